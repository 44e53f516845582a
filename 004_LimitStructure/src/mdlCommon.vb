Imports System.Reflection
Imports System.Runtime.InteropServices

''' <summary>
''' Turns the Pack-1 structures into the bytes that travel and back again.
''' </summary>
Public Module mdlCommon
    ''' <summary>
    ''' The structure's bytes as the marshaler lays them out. Fixed-size arrays left Nothing (or of
    ''' another length) are first given their declared size, zero-filled, also inside nested
    ''' structures, so an unset text field travels as NULs.
    ''' </summary>
    Public Function Struct2Bytes(ByVal oStruct As Object) As Byte()
        oStruct = FillArrays(oStruct)
        Dim iSize As Integer = Marshal.SizeOf(oStruct)
        Dim bytes(iSize - 1) As Byte
        Dim ptr As IntPtr = Marshal.AllocHGlobal(iSize)
        Try
            Marshal.StructureToPtr(oStruct, ptr, False)
            Marshal.Copy(ptr, bytes, 0, iSize)
        Finally
            Marshal.FreeHGlobal(ptr)
        End Try
        Return bytes
    End Function

    ''' <summary>Reads a structure of type t from the bytes; missing trailing bytes count as zero.</summary>
    Public Function Bytes2Struct(ByVal bytes() As Byte, ByVal t As Type) As Object
        Dim iSize As Integer = Marshal.SizeOf(t)
        Dim buffer(iSize - 1) As Byte
        Array.Copy(bytes, buffer, Math.Min(bytes.Length, iSize))
        Dim ptr As IntPtr = Marshal.AllocHGlobal(iSize)
        Try
            Marshal.Copy(buffer, 0, ptr, iSize)
            Return Marshal.PtrToStructure(ptr, t)
        Finally
            Marshal.FreeHGlobal(ptr)
        End Try
    End Function

    ''' <summary>The two arrays one after the other.</summary>
    Public Function AddUp(ByVal bytes1() As Byte, ByVal bytes2() As Byte) As Byte()
        If bytes1 Is Nothing Then bytes1 = New Byte() {}
        If bytes2 Is Nothing Then bytes2 = New Byte() {}
        Dim result(bytes1.Length + bytes2.Length - 1) As Byte
        bytes1.CopyTo(result, 0)
        bytes2.CopyTo(result, bytes1.Length)
        Return result
    End Function

    Private Function FillArrays(ByVal oStruct As Object) As Object
        For Each f As FieldInfo In oStruct.GetType.GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
            Dim oMarshalAs As MarshalAsAttribute = CType(Attribute.GetCustomAttribute(f, GetType(MarshalAsAttribute)), MarshalAsAttribute)
            If f.FieldType.IsArray AndAlso oMarshalAs IsNot Nothing AndAlso oMarshalAs.Value = UnmanagedType.ByValArray Then
                Dim aValue As Array = CType(f.GetValue(oStruct), Array)
                If aValue Is Nothing OrElse aValue.Length <> oMarshalAs.SizeConst Then
                    Dim aSized As Array = Array.CreateInstance(f.FieldType.GetElementType, oMarshalAs.SizeConst)
                    If aValue IsNot Nothing Then Array.Copy(aValue, aSized, Math.Min(aValue.Length, aSized.Length))
                    aValue = aSized
                End If
                If IsRecord(f.FieldType.GetElementType) Then
                    For i As Integer = 0 To aValue.Length - 1
                        aValue.SetValue(FillArrays(aValue.GetValue(i)), i)
                    Next
                End If
                f.SetValue(oStruct, aValue)
            ElseIf IsRecord(f.FieldType) Then
                f.SetValue(oStruct, FillArrays(f.GetValue(oStruct)))
            End If
        Next
        Return oStruct
    End Function

    Private Function IsRecord(ByVal t As Type) As Boolean
        Return t.IsValueType AndAlso Not t.IsPrimitive AndAlso Not t.IsEnum AndAlso t.Namespace <> "System"
    End Function

    ''' <summary>Text of a fixed byte field, without NUL padding and spaces; "" when unset.</summary>
    Friend Function Bytes2Text(ByVal bytes() As Byte) As String
        If bytes Is Nothing Then Return ""
        Return System.Text.Encoding.ASCII.GetString(bytes).Replace(vbNullChar, "").Trim
    End Function

    ''' <summary>The text padded or cut to the field's size.</summary>
    Friend Function Text2Bytes(ByVal sText As String, ByVal iSize As Integer) As Byte()
        Return System.Text.Encoding.ASCII.GetBytes(If(sText, "").PadRight(iSize + 1).Remove(iSize))
    End Function
End Module
