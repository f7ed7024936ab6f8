''' <summary>
''' Declares a module that holds no members or code at all.
''' </summary>
Module modForm


End Module
