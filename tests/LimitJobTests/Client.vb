Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports xLimitStation
Imports xLimitStation.mdlCommon
Imports Xunit

''' <summary>
''' The client program in this process (one per process: its state is global), on Ui's thread:
''' started as with colordef.dat present (main window, login form), logged in through the login
''' form. Another user logs in as after a restart of the program.
''' </summary>
Friend Module Client

    Private m_sUser As String = ""

    Public Sub LoginAs(ByVal fx As StandIns, ByVal sUser As String, ByVal sPwd As String)
        If m_sUser = sUser Then Return
        Dim o As New ClassLibrary.clsPersistValues(Path.Combine(Application.StartupPath, "ServerConfLimit.cfg"))
        o.WriteValue("IP", "127.0.0.1") : o.WriteValue("PIP", "127.0.0.1") : o.WriteValue("PORT", fx.LimitPort.ToString)
        o.SaveToFile()
        Ui.Run(Sub()
                   If g_objMDIMain Is Nothing Then
                       ' The cheque image dialog is modal: closed as it appears.
                       Dim tmr As New Timer With {.Interval = 100}
                       AddHandler tmr.Tick, Sub() Application.OpenForms.OfType(Of frmUploadCheque).ToList.ForEach(Sub(f) f.Close())
                       tmr.Start()
                       g_objMDIMain = New frmMDIClient
                       g_objMDIMain.Show()
                   Else
                       g_objclient.Disconnect("relogin")
                       g_objMDIMain.CloseFormsOnLogOff()
                       g_objMDIMain.EnableDisableMenu(New ArrayList)
                       g_objLimitReqs = New clsLimitReqs
                       For Each c As Object In New Object() {g_alxtb, g_alReasons, g_htLoginIDWiseLimitAmt, g_htLoginIDWiseLimitAmtClone, g_htLimitClosedClients, g_alColumn2Hide}
                           CallByName(c, "Clear", CallType.Method)
                       Next
                       CallPrivate(g_objMDIMain, "ShowLoginForm")
                   End If
               End Sub)
        Assert.True(Ui.WaitFor(Function() g_objfrmLogin IsNot Nothing AndAlso g_objfrmLogin.Visible))
        Ui.Run(Sub()
                   Ctl(Of Control)(g_objfrmLogin, "xtbLogin").Text = sUser
                   Ctl(Of Control)(g_objfrmLogin, "xtbPassword").Text = sPwd
                   Ctl(Of RadioButton)(g_objfrmLogin, "optLAN").Checked = True
                   CallPrivate(g_objfrmLogin, "btnLogin_Click", Nothing, EventArgs.Empty)
               End Sub)
        Assert.True(Ui.WaitFor(Function() g_objfrmLogin.IsDisposed AndAlso g_objLimitReqs.GetClientCodes.Length > 0 AndAlso g_htLoginIDWiseLimitAmtClone.Count > 0))
        Threading.Thread.Sleep(1000)
        m_sUser = sUser
    End Sub

    ''' <summary>A designer control (Friend in the program) of a form.</summary>
    Public Function Ctl(Of T)(ByVal f As Object, ByVal sName As String) As T
        Return CType(Member(f, sName), T)
    End Function

    ''' <summary>Clicks a menu item of the main window and returns the form it opened.</summary>
    Public Function OpenFromMenu(Of T As Form)(ByVal sMenu As String, ByVal getForm As Func(Of T)) As T
        Ui.Run(Sub() Ctl(Of ToolStripMenuItem)(g_objMDIMain, sMenu).PerformClick())
        Assert.True(Ui.WaitFor(Function() getForm() IsNot Nothing AndAlso getForm().Visible))
        Threading.Thread.Sleep(300)
        Return Ui.Get(getForm)
    End Function
End Module

