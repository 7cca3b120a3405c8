''' <summary>
''' Supplies a path prefix, "test/" when isTest is set and nothing otherwise.
''' </summary>
Module VersionPicker
    Public ReadOnly isTest As Boolean = False
    Public Function getPathString() As String
        Return IIf(isTest, "test/", "").ToString
    End Function
End Module
