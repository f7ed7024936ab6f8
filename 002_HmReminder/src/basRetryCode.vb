' Tracks failed reminder runs in a fixed array of slots keyed by reminder ID. SetRetry is called
' after a failure and either bumps an existing slot's count or claims a free slot. ClearRetry is
' called after a success and frees the slot. CheckRetry, IsRetry, GetRetryCount and GetRetryDate
' only read the slots, so callers can decide whether to try a reminder again. All of this state is
' module-level and shared by every caller.
Option Strict On
Option Explicit On

Imports System

Module basRetryCode
    ''' <summary>
    ''' One slot: which reminder failed, how many times it has failed, and the time of the last
    ''' failure.
    ''' </summary>
    Public Structure RetryList
        Dim RemID As String     'リマインダID
        Dim Count As Integer    'リトライカウント
        Dim RunDate As Date     'リトライ日時
    End Structure

    ''' <summary>
    ''' A slot is free when its RemID is empty; an untouched String slot is Nothing, which VB
    ''' compares equal to "", so every slot starts free. Every loop here scans slots 0 to ALLREMCOUNT - 1.
    ''' </summary>
    Public psttRetryList(ALLREMCOUNT) As RetryList

    '処理が成功したらリトライ情報をクリアする
    Public Sub ClearRetry(RemID As String)
        Dim i As Integer

        ' Only the first slot holding the ID is cleared; an ID that has no slot leaves the array
        ' unchanged.
        For i = 0 To ALLREMCOUNT - 1
            If RemID = psttRetryList(i).RemID Then
                psttRetryList(i).RemID = ""
                psttRetryList(i).Count = 0
                psttRetryList(i).RunDate = Nothing
                Exit For
            End If
        Next
    End Sub

    '処理が失敗したらカウントに１を入れる
    Public Sub SetRetry(RemID As String)
        Dim i As Integer
        Dim iNumOrg As Integer  '入れる場所(リトライ済み)
        Dim iNumNew As Integer  '入れる場所
        iNumOrg = -1
        iNumNew = -1
        ' The loop stops early only once both a free slot and the ID's slot are found. If the ID
        ' is absent, the loop runs to the end, so iNumNew ends as the highest-index free slot.
        For i = 0 To ALLREMCOUNT - 1
            If psttRetryList(i).RemID = "" Then
                iNumNew = i
            End If
            If RemID = psttRetryList(i).RemID Then
                iNumOrg = i
            End If
            If (iNumNew <> -1) And (iNumOrg <> -1) Then
                Exit For
            End If
        Next
        ' An existing slot counts up and gets a new timestamp. Otherwise a new slot starts at 1,
        ' so three calls for the same ID give Count = 3.
        If iNumOrg <> -1 Then
            psttRetryList(iNumOrg).Count = psttRetryList(iNumOrg).Count + 1
            psttRetryList(iNumOrg).RunDate = Now
        Else
            psttRetryList(iNumNew).RemID = RemID
            psttRetryList(iNumNew).Count = 1
            psttRetryList(iNumNew).RunDate = Now
        End If
    End Sub

    '３回以上処理が失敗していたらFalse
    Public Function CheckRetry(RemID As String) As Boolean
        Dim i As Integer
        Dim iCount As Integer

        iCount = 0
        For i = 0 To ALLREMCOUNT - 1
            If RemID = psttRetryList(i).RemID Then
                iCount = psttRetryList(i).Count
                Exit For
            End If
        Next
        ' The third failure blocks further tries. Counts 0, 1 and 2 return True, and 3 returns
        ' False. An ID with no slot counts as 0, so it is allowed.
        If iCount > 2 Then
            CheckRetry = False
        Else
            CheckRetry = True
        End If
    End Function

    'リトライしてる？してたらTrue
    Public Function IsRetry() As Boolean
        Dim i As Integer

        IsRetry = False
        ' True as soon as any occupied slot has a positive count.
        For i = 0 To ALLREMCOUNT - 1
            If psttRetryList(i).RemID <> "" Then
                If psttRetryList(i).Count > 0 Then
                    IsRetry = True
                    Exit For
                End If
            End If
        Next
    End Function

    'リトライした回数を返す
    Public Function GetRetryCount(RemID As String) As Integer
        Dim i As Integer

        GetRetryCount = 0
        For i = 0 To ALLREMCOUNT - 1
            If psttRetryList(i).RemID = RemID Then
                GetRetryCount = psttRetryList(i).Count
                Exit For
            End If
        Next
    End Function

    'リトライした日時を返す
    Public Function GetRetryDate(RemID As String) As Date
        Dim i As Integer

        ' With no slot for the ID, the result stays Nothing, which is Date.MinValue.
        GetRetryDate = Nothing
        For i = 0 To ALLREMCOUNT - 1
            If psttRetryList(i).RemID = RemID Then
                GetRetryDate = psttRetryList(i).RunDate
                Exit For
            End If
        Next
    End Function
End Module
