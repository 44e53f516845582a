''' <summary>
''' Branch master of the client (mdlCommon.g_objBranchMast); nothing reads it yet.
''' </summary>
Public Class clsBranchMast
End Class
