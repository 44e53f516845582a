Imports System.IO
Imports Xunit

Public Class DataLayerConfigTests
    <Fact> Public Sub ConnectionStringComesFromTheUdlFile()
        Dim sUdl As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N") & ".udl")
        ' Text.Encoding.Unicode writes the .udl as UTF-16.
        File.WriteAllText(sUdl, "[oledb]" & vbCrLf & "; Everything after this line is an OLE DB initstring" & vbCrLf & _
            "Provider=SQLOLEDB.1;Password=pw1;Persist Security Info=True;User ID=limit;Initial Catalog=LimitDB;Data Source=127.0.0.1,14330" & vbCrLf, Text.Encoding.Unicode)
        ' Both classes should turn Data Source, User ID, Password and Initial Catalog into server,
        ' uid, pwd and database, drop Provider, and append the MARS and pool settings.
        Dim sExpected As String = "server=127.0.0.1,14330;uid=limit;pwd=pw1;database=LimitDB;multipleactiveresultsets=True;max pool size=2000;"
        Assert.Equal(sExpected, New LimitDataLayer.clsDB().GetConnectionString(sUdl))
        Assert.Equal(sExpected, New ClassLibrary.clsConnStr().GetConnectionString(sUdl))
        ' A missing .udl gives an empty string, not an exception.
        Assert.Equal("", New LimitDataLayer.clsDB().GetConnectionString(sUdl & ".missing"))
    End Sub
End Class
