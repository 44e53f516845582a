Imports System.Linq
Imports System.Reflection
Imports System.Runtime.InteropServices

''' <summary>
''' Turns the Pack-1 structures into the bytes that travel and back again.
''' </summary>
Public Module mdlCommon
    ''' <summary>
    ''' The structure's bytes as the sequential layout lays them out: fields in declaration order,
    ''' each aligned to the smaller of its size and the structure's Pack, fixed arrays
    ''' (ByValArray) inline at their declared size. Arrays left Nothing travel as zeros, so an
    ''' unset text field travels as NULs. Written out here because Mono's marshaler garbles arrays
    ''' of structures that hold arrays.
    ''' </summary>
    Public Function Struct2Bytes(ByVal oStruct As Object) As Byte()
        Dim ms As New IO.MemoryStream
        WriteValue(ms, oStruct, oStruct.GetType)
        Return ms.ToArray
    End Function

    ''' <summary>Reads a structure of type t from the bytes; missing trailing bytes count as zero.</summary>
    Public Function Bytes2Struct(ByVal bytes() As Byte, ByVal t As Type) As Object
        Dim buffer(SizeOfType(t) - 1) As Byte
        Array.Copy(bytes, buffer, Math.Min(bytes.Length, buffer.Length))
        Return ReadValue(buffer, 0, t)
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

    Private Function Fields(ByVal t As Type) As FieldInfo()
        Return t.GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).OrderBy(Function(f) f.MetadataToken).ToArray
    End Function

    Private Function Pack(ByVal t As Type) As Integer
        Dim iPack As Integer = t.StructLayoutAttribute.Pack
        Return If(iPack = 0, 8, iPack)
    End Function

    Private Function ArrayLength(ByVal f As FieldInfo) As Integer
        Return CType(Attribute.GetCustomAttribute(f, GetType(MarshalAsAttribute)), MarshalAsAttribute).SizeConst
    End Function

    Private Function ElementType(ByVal f As FieldInfo) As Type
        Return If(f.FieldType.IsArray, f.FieldType.GetElementType, f.FieldType)
    End Function

    Private Function PrimitiveType(ByVal t As Type) As Type
        Return If(t.IsEnum, [Enum].GetUnderlyingType(t), t)
    End Function

    Private Function PrimitiveSize(ByVal t As Type) As Integer
        t = PrimitiveType(t)
        If t Is GetType(Boolean) Then Return 4
        If t Is GetType(Char) Then Return 1
        Return Marshal.SizeOf(t)
    End Function

    ''' <summary>Alignment a value of type t asks for, before the enclosing Pack caps it.</summary>
    Private Function Alignment(ByVal t As Type) As Integer
        If Not IsRecord(t) Then Return PrimitiveSize(t)
        Dim iMax As Integer = 1
        For Each f As FieldInfo In Fields(t)
            iMax = Math.Max(iMax, FieldAlignment(t, f))
        Next
        Return iMax
    End Function

    Private Function FieldAlignment(ByVal t As Type, ByVal f As FieldInfo) As Integer
        Return Math.Min(Pack(t), Alignment(ElementType(f)))
    End Function

    Private Function SizeOfType(ByVal t As Type) As Integer
        If Not IsRecord(t) Then Return PrimitiveSize(t)
        Dim iOffset As Integer = 0
        For Each f As FieldInfo In Fields(t)
            iOffset = Align(iOffset, FieldAlignment(t, f))
            iOffset += SizeOfType(ElementType(f)) * If(f.FieldType.IsArray, ArrayLength(f), 1)
        Next
        Return Align(iOffset, Alignment(t))
    End Function

    Private Function Align(ByVal iOffset As Integer, ByVal iAlign As Integer) As Integer
        Return ((iOffset + iAlign - 1) \ iAlign) * iAlign
    End Function

    ''' <summary>Appends the value at the stream's end; Nothing writes zeros.</summary>
    Private Sub WriteValue(ByVal ms As IO.MemoryStream, ByVal oValue As Object, ByVal t As Type)
        Dim iStart As Long = ms.Length
        If Not IsRecord(t) Then
            Dim bytes(PrimitiveSize(t) - 1) As Byte
            If oValue IsNot Nothing Then
                Select Case PrimitiveType(t).Name
                    Case "Single" : bytes = BitConverter.GetBytes(CSng(oValue))
                    Case "Double" : bytes = BitConverter.GetBytes(CDbl(oValue))
                    Case "UInt64" : bytes = BitConverter.GetBytes(CULng(oValue))
                    Case "Boolean" : bytes = BitConverter.GetBytes(If(CBool(oValue), 1, 0))
                    Case "Char" : bytes(0) = CByte(AscW(CChar(oValue)) And 255)
                    Case Else : Array.Copy(BitConverter.GetBytes(Convert.ToInt64(oValue)), bytes, bytes.Length)
                End Select
            End If
            ms.Write(bytes, 0, bytes.Length)
            Return
        End If
        For Each f As FieldInfo In Fields(t)
            ms.SetLength(iStart + Align(CInt(ms.Length - iStart), FieldAlignment(t, f)))
            ms.Position = ms.Length
            Dim oField As Object = If(oValue Is Nothing, Nothing, f.GetValue(oValue))
            If f.FieldType.IsArray Then
                Dim aValue As Array = CType(oField, Array)
                For i As Integer = 0 To ArrayLength(f) - 1
                    WriteValue(ms, If(aValue IsNot Nothing AndAlso i < aValue.Length, aValue.GetValue(i), Nothing), ElementType(f))
                Next
            Else
                WriteValue(ms, oField, f.FieldType)
            End If
        Next
        ms.SetLength(iStart + Align(CInt(ms.Length - iStart), Alignment(t)))
        ms.Position = ms.Length
    End Sub

    ''' <summary>Reads a value of type t at iOffset and moves iOffset past it.</summary>
    Private Function ReadValue(ByVal bytes() As Byte, ByRef iOffset As Integer, ByVal t As Type) As Object
        If Not IsRecord(t) Then
            Dim oValue As Object
            Select Case PrimitiveType(t).Name
                Case "Single" : oValue = BitConverter.ToSingle(bytes, iOffset)
                Case "Double" : oValue = BitConverter.ToDouble(bytes, iOffset)
                Case "Boolean" : oValue = BitConverter.ToInt32(bytes, iOffset) <> 0
                Case "Char" : oValue = ChrW(bytes(iOffset))
                Case "Byte" : oValue = bytes(iOffset)
                Case "SByte" : oValue = CSByte(If(bytes(iOffset) > 127, bytes(iOffset) - 256, bytes(iOffset)))
                Case "Int16" : oValue = BitConverter.ToInt16(bytes, iOffset)
                Case "UInt16" : oValue = BitConverter.ToUInt16(bytes, iOffset)
                Case "Int32" : oValue = BitConverter.ToInt32(bytes, iOffset)
                Case "UInt32" : oValue = BitConverter.ToUInt32(bytes, iOffset)
                Case "UInt64" : oValue = BitConverter.ToUInt64(bytes, iOffset)
                Case Else : oValue = BitConverter.ToInt64(bytes, iOffset)
            End Select
            iOffset += PrimitiveSize(t)
            Return If(t.IsEnum, [Enum].ToObject(t, oValue), oValue)
        End If
        Dim iStart As Integer = iOffset
        Dim oStruct As ValueType = CType(Activator.CreateInstance(t), ValueType) ' not Object: Visual Basic would copy the box
        For Each f As FieldInfo In Fields(t)
            iOffset = iStart + Align(iOffset - iStart, FieldAlignment(t, f))
            If f.FieldType.IsArray Then
                Dim aValue As Array = Array.CreateInstance(ElementType(f), ArrayLength(f))
                For i As Integer = 0 To aValue.Length - 1
                    aValue.SetValue(ReadValue(bytes, iOffset, ElementType(f)), i)
                Next
                f.SetValue(oStruct, aValue)
            Else
                f.SetValue(oStruct, ReadValue(bytes, iOffset, f.FieldType))
            End If
        Next
        iOffset = iStart + Align(iOffset - iStart, Alignment(t))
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
