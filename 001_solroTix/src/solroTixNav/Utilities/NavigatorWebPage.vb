' Chooses a reachable navigation URL. The constructor replaces the built-in list with the
' comma-separated value from 公開函數.setInfo("WebPage") and shuffles it. If that throws, the built-in
' list stays. getLink then probes each link in order and returns the first one that answers. If
' none answers, it falls back to _defaultLink.
Namespace solroTixNav.Utilities
Public Class NavigatorWebPage
    Protected _defaultLink As String = "http://navigate-stage.example"
    Protected _links As String() = New String() {"http://navigate1.example", "http://navigate2.example", "http://navigate3.example", "http://navigate4.example", "http://navigate5.example", "http://navigate-stage.example"}
    ''' <summary>
    ''' Built once when the type is first used, so getInstance always returns this same instance.
    ''' </summary>
    Private Shared _instance As NavigatorWebPage = New NavigatorWebPage
    Private Sub New()
        Try
            _links = 公開函數.setInfo("WebPage").Split(","c)
            _Shuffle(_links)
        Catch ex As System.Exception
        End Try
    End Sub
    Public Shared Function getInstance() As NavigatorWebPage
        Return _instance
    End Function

    Public Function getLink() As String
        Dim HttpOK As Boolean
        Dim link As String = _defaultLink
        Dim responseText As String = String.Empty
        For Each str As String In _links
            ' The timestamp query makes each request URL differ. Because "hh" is a 12-hour clock,
            ' morning and evening values can coincide.
            HttpOK = 公開函數.HTTP_GET(str & "?da=" & DateTime.Now.ToString("yyyyMMddhhmmss"), responseText, 5000)
            If HttpOK Then
                link = str
                Exit For
            End If
        Next
        Return link
    End Function
    Protected Sub _Shuffle(Of T)(ByRef data As T())
        Dim r As New Random
        ' For each position n, k is drawn from 0..n and the two entries swap. For example, with
        ' three items, n=1 picks k from {0,1} and n=2 picks k from {0,1,2}.
        For n As Integer = 0 To data.GetUpperBound(0)
            Dim k As Integer = r.Next(0, n + 1) : Dim temp As T = data(k)
            data(k) = data(n) : data(n) = temp
        Next
    End Sub
End Class
End Namespace
