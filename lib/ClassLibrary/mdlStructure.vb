''' <summary>
''' What every library routine hands back: whether it worked, a message and the result itself.
''' </summary>
Public Module mdlStructure
    Public Structure FuncResponse
        Public bStatus As Boolean
        Public Msg As String
        Public oRetObject As Object
    End Structure
End Module
