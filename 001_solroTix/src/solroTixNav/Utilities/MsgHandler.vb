' Keeps one lazily created instance holding an in-memory install flag and a marker file in the
' startup folder. readState reports whether that file exists, and writeState creates it. The
' installState property is never read or set by either method.
Namespace solroTixNav.Utilities
Public Class MsgHandler
    Protected _installState As Boolean = False
    Protected Sub New()
    End Sub
    Protected Shared _instance As MsgHandler = Nothing
    Public Shared Function getInstance() As MsgHandler
        If _instance Is Nothing Then _instance = New MsgHandler()
        Return _instance
    End Function
    Public Property installState() As Boolean
        Get
            Return _installState
        End Get
        Set(ByVal value As Boolean)
            _installState = value
        End Set
    End Property
    Public Function readState() As Boolean
        Dim result As Boolean = False
        Try
            ' Any exception is swallowed, so a failed check reports False.
            result = IO.File.Exists(Application.StartupPath & "\installedstate.ini")
        Catch ex As Exception

        End Try
        Return result
    End Function
    Public Sub writeState()
        If Not IO.File.Exists(Application.StartupPath & "\installedstate.ini") Then
            ' Open with Create followed straight away by Close leaves an empty file, because only
            ' its presence is checked.
            IO.File.Open(Application.StartupPath & "\installedstate.ini", IO.FileMode.Create).Close()
        End If
    End Sub

End Class
End Namespace
