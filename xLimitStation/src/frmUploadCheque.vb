' Writes the cheque image bytes given to the constructor to a file in the application startup
' folder, shows that file in the picture box when the form loads, and on close disposes the shown
' image and deletes the file. The constructor only stores the bytes and name, so the write and the
' display both happen in Load, in that order. Every file name passes through GetImagePath, which
' turns it into a full path and rejects anything that resolves outside the startup folder. Each
' step logs its exceptions through ErrorLog instead of raising them.
Imports System.IO
Imports ClassLibrary.mdlCommon
Public Class frmUploadCheque
    Dim bytImage() As Byte
    Dim sfilename As String

    Public Sub New(ByVal Imagedata() As Byte, ByVal Filename As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        bytImage = Imagedata
        sfilename = Filename
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub frmUploadCheque_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ConvertBytesToImageFile(bytImage, sfilename)
        ShowImage(sfilename)
    End Sub

    Private Sub frmUploadCheque_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            'Release memory
            If picchequeimage.Image IsNot Nothing Then
                picchequeimage.Image.Dispose()
            End If
            ' The image is disposed first, then the file written at load is removed; if
            ' GetImagePath throws here, the file stays and the error is logged.
            System.IO.File.Delete(GetImagePath(sfilename))
        Catch excp As Exception
            ErrorLog(excp)
        End Try
    End Sub

    Public Sub ConvertBytesToImageFile(ByVal ImageData() As Byte, ByVal FilePath As String)
        Dim bw As BinaryWriter = Nothing
        Dim fl As FileStream = Nothing

        Try
            ' FileMode.Create below replaces any existing file of the same resolved name.
            FilePath = GetImagePath(FilePath)
            fl = New FileStream(FilePath, FileMode.Create, FileAccess.Write)
            bw = New BinaryWriter(fl)

            bw.Write(ImageData)
            bw.Flush()

        Catch excp As Exception
            ErrorLog(excp)

        Finally
            If bw IsNot Nothing Then bw.Close()
            If fl IsNot Nothing Then fl.Close()
        End Try
    End Sub

    Private Sub ShowImage(ByVal filename As String)
        Try
            ' If the write failed and no file exists, the load exception is logged and the picture
            ' box stays empty.
            picchequeimage.Load(GetImagePath(filename))
        Catch excp As Exception
            ErrorLog(excp)

        End Try

    End Sub

    Private Function GetImagePath(ByVal filename As String) As String
        ' Trimming and then adding one separator makes the prefix end in exactly one separator. A
        ' folder such as "\App2" therefore does not match a base of "\App\".
        Dim basePath As String = Path.GetFullPath(Application.StartupPath).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        ' GetFullPath collapses ".." segments. With base "\App\" and name "..\x.jpg", the result
        ' is "\x.jpg", which fails the check below. An absolute name is kept as is by Combine and
        ' is checked the same way.
        Dim fullPath As String = Path.GetFullPath(Path.Combine(basePath, filename))
        If Not fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase) Then
            Throw New UnauthorizedAccessException("Image file path is outside the application folder.")
        End If
        Return fullPath
    End Function
End Class
