Imports System.Text.RegularExpressions


Namespace comm
Public Class RegMatch
    ' 得到某正则的值
    ' $Param StrR    正则（里面要有*?,并且*部分将被返回）,如“a*?f*?b*?c”
    ' $Param strContent   请求的内容  此用HttpObject.GetHTML()得到
    ' $Return  返回*部分的值
    Public Shared Function Match(StrR As String, strContent As String, Key As String) As String
        Dim s As String = Nothing
        Dim reg As Regex
        Dim Matchs As Match
        Try
            reg = New Regex(StrR)
            Matchs = reg.Match(strContent)
            If (Matchs.Success) Then
                s = Matchs.Result("${" & Key & "}")
            End If
        Catch e As Exception
        End Try
        Return s
    End Function
    
    
    Public Shared Function GetInputValue(Key As String, strContent As String) As String
        Dim Mt As Match = Nothing
        Dim reg As Regex
        Dim _str As String = ""
        Try
            reg = New Regex("<input(.*?)name=""" & Key & """(.*?)value=""(?<value>.*?)""(.*?)>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            Mt = reg.Match(strContent)
            If (Mt.Success) Then
                _str = Mt.Result("${value}")
            End If
        Catch e As Exception
        End Try
        Return _str
    End Function


    ' 是否存在某正则
    ' $Param strContent   请求的内容  此用HttpObject.GetHTML()得到
    Public Shared Function Match(StrR As String, strContent As String) As Boolean
        Dim Mt As Match
        Dim reg As Regex
        Dim s As String = Nothing
        Try
            reg = New Regex(StrR)
            Mt = reg.Match(strContent)
            Return Mt.Success
        Catch e As Exception
            Return s
        End Try
    End Function
    
    
    ' 得到某些正则的值
    ' $Param StrR    正则（里面要有*?,并且*部分将被返回,如“a*?f*?b*?c”）
    ' $Param strContent   请求的内容  此用HttpObject.GetHTML()得到
    Public Shared Function Matches(StrR As String, strContent As String) As MatchCollection
        Dim Mts As MatchCollection = Nothing

        Try
            Dim reg As Regex = New Regex(StrR)
            Mts = reg.Matches(strContent)
        Catch e As Exception

        End Try
        Return Mts
    End Function


End Class
End Namespace
