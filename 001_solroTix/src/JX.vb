''' <summary>
''' Shared read-only names for the game, its path form, two registry names and two view names, plus
''' a writable game path.
''' </summary>
Module JX
    Public ReadOnly name As String = "劍俠情緣叁"
    Public ReadOnly name_ForPath As String = "劍俠情緣3"
    Public gamepath As String = ""
    Public ReadOnly RegName As String = "JX3"
    Public ReadOnly RegName_hd As String = "JX3_hd"
    Public ReadOnly gView As String = "g1View"
    Public ReadOnly gViewAdd As String = "g1ViewAdd"
End Module
