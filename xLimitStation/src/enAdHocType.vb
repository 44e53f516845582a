''' <summary>
''' Kind of an ad hoc HO change, carried in iAdHocLimit: UPDATE replaces the limit, ADD adds to it.
''' </summary>
Public Enum enAdHocType As Integer
    Reduce = 2
    Addition = 3
End Enum
