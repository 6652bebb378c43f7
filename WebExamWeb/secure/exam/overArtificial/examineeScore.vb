' Wraps one examinee's score string of the form id=addr&score_addr&score, for example
' "s01=3&2.5_7&4". getExamineeId and getScores parse this text, setScore rewrites it in place, and
' ToString returns the current text. Callers therefore read and update scores only through this
' one string.
Imports Microsoft.VisualBasic
Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Public Class examineeScore
    Dim pExamineeScoreStr As String
    Public Sub New(ByVal examineeScoreStr As String)
        pExamineeScoreStr = examineeScoreStr
    End Sub
    Function getExamineeId() As String
        ' The lazy \S+? runs up to the first "=" without consuming it. "s01=3&2.5" yields "s01";
        ' whitespace before "=" or no "=" at all yields Nothing.
        Dim rex As New Regex("^\S+?(?==)")
        Dim result As Match
        result = rex.Match(pExamineeScoreStr)
        If result.Success Then
            Return result.Value
        End If
        Return Nothing
    End Function
    Function getScores() As Dictionary(Of Int32, Decimal)
        Dim scoresStr As String
        Dim scores As String()
        Dim scoreStr As String
        Dim ampIndex As Int32
        Dim keyAddr As Int32
        Dim score As Decimal

        Dim ret As New Dictionary(Of Int32, Decimal)
        ' With no "=", IndexOf returns -1, so the whole string is parsed as scores.
        scoresStr = pExamineeScoreStr.Substring(pExamineeScoreStr.IndexOf("="c) + 1)
        scores = scoresStr.Split("_"c)
        For Each scoreStr In scores
            ampIndex = scoreStr.IndexOf("&")
            ' Each piece needs an "&", or Substring throws, and a repeated address makes
            ' Dictionary.Add throw. The example gives 3→2.5 and 7→4.
            keyAddr = CInt(scoreStr.Substring(0, ampIndex))
            score = CDec(scoreStr.Substring(ampIndex + 1))
            ret.Add(keyAddr, score)
        Next
        Return ret
    End Function

    Sub setScore(ByVal keyAddr As Int32, ByVal score As Decimal)
        Dim str As String
        Dim str0 As String
        Dim str1 As String

        Dim index_next As Int32
        Dim firstClip As String
        Dim secondClip As String

        str = pExamineeScoreStr.Substring(pExamineeScoreStr.IndexOf("="c) + 1)
        str0 = CStr(keyAddr) & "&"
        ' The target address is the first entry. setScore(3, 5) on the example gives
        ' "s01=3&5_7&4", keeping everything from the first "_" onward.
        If str.StartsWith(str0) Then
            firstClip = pExamineeScoreStr.Substring(0, pExamineeScoreStr.IndexOf("="c) + 1)
            index_next = pExamineeScoreStr.IndexOf("_"c)
            If index_next > -1 Then
                pExamineeScoreStr = firstClip + str0 + CStr(score) + pExamineeScoreStr.Substring(pExamineeScoreStr.IndexOf("_"c))
            Else
                pExamineeScoreStr = firstClip + str0 + CStr(score)
            End If
        Else
            ' The leading "_" and trailing "&" match only a whole address, so "_7&" cannot match
            ' inside "_17&".
            str1 = "_" + CStr(keyAddr) + "&"
            Dim addr0 As Int32
            addr0 = pExamineeScoreStr.IndexOf(str1)
            If addr0 >= 0 Then

                firstClip = pExamineeScoreStr.Substring(0, addr0)
                secondClip = pExamineeScoreStr.Substring(addr0 + str1.Length)
                ' For setScore(7, 1), firstClip is "s01=3&2.5" and secondClip is "4". Since
                ' secondClip has no "_", the result is "s01=3&2.5_7&1".
                If secondClip.IndexOf("_") = -1 Then
                    pExamineeScoreStr = firstClip + "_" + CStr(keyAddr) + "&" + CStr(score)
                Else
                    Dim thirdClip As String
                    thirdClip = secondClip.Substring(secondClip.IndexOf("_"))
                    pExamineeScoreStr = firstClip + "_" + CStr(keyAddr) + "&" + CStr(score) + thirdClip
                End If

            Else
                ' An address not yet present is appended, so setScore(9, 0) adds "_9&0" at the
                ' end.
                pExamineeScoreStr = pExamineeScoreStr + "_" + CStr(keyAddr) + "&" + CStr(score)
            End If
        End If

    End Sub
    Public Overrides Function ToString() As String
        Return pExamineeScoreStr
    End Function
End Class
