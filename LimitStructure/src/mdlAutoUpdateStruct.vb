Imports System.Runtime.InteropServices
Imports LimitStructure.mdlStructureServer

''' <summary>
''' Auto-update packets: the release's file list (ten files a packet) and the files' contents in
''' chunks.
''' </summary>
Public Module mdlAutoUpdateStruct
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure VersionDetails
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Public ClientVersion() As ClientVersion
        Public iDtUpdated As UInt32
        ''' <summary>1 on the last packet of the list.</summary>
        Public iLastPkt As Int32
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure FileData
        Public Const cChunkSize As Integer = 8192
        ''' <summary>1 once every file has been sent.</summary>
        Public AllDone As Int32
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
        Private _FileName() As Byte
        Public Property FileName() As String
            Get
                Return Bytes2Text(_FileName)
            End Get
            Set(ByVal value As String)
                _FileName = Text2Bytes(value, 30)
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cChunkSize)> _
        Public FileContent() As Byte
        ''' <summary>Bytes of FileContent in use.</summary>
        Public FileLength As Int32
        ''' <summary>1 on the file's last chunk.</summary>
        Public LastData As Int32
    End Structure
End Module
