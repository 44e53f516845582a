Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports xLimitStation

''' <summary>
''' The client's UI thread, as in the program: a message loop (Application.Run) on which every form
''' the client makes lives and every socket event arrives. Message boxes are closed as they appear;
''' their texts are kept in Shown.
''' </summary>
Friend Module Ui
    Private m_frm As Form
    Private ReadOnly m_alShown As New List(Of String)

    Private Sub EnsureStarted()
        If m_frm IsNot Nothing Then Return
        Dim ready As New ManualResetEvent(False)
        Dim th As New Thread(Sub()
                                 Dim frm As New Form With {.ShowInTaskbar = False}
                                 Dim h As IntPtr = frm.Handle
                                 Dim tmr As New Windows.Forms.Timer With {.Interval = 100}
                                 AddHandler tmr.Tick, AddressOf CloseMessageBoxes
                                 tmr.Start()
                                 m_frm = frm
                                 ready.Set()
                                 Application.Run()
                             End Sub) With {.IsBackground = True}
        th.SetApartmentState(ApartmentState.STA)
        th.Start()
        ready.WaitOne()
    End Sub

    Private Sub CloseMessageBoxes(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.GetType().Name = "MessageBoxForm" Then
                SyncLock m_alShown
                    m_alShown.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                End SyncLock
                f.Close()
            End If
        Next
    End Sub

    ''' <summary>Ends the client as its Exit does (log-off skipped), so that no form outlives the loop.</summary>
    Public Sub Shutdown()
        If m_frm Is Nothing Then Return
        Run(Sub()
                g_Exit = True
                g_objclient.Disconnect("test end")
                If g_objMDIMain IsNot Nothing Then g_objMDIMain.GetType().GetField("m_bExit", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(g_objMDIMain, True)
                Application.Exit()
            End Sub)
    End Sub

    Public Sub Run(ByVal a As Action)
        EnsureStarted()
        m_frm.Invoke(a)
    End Sub

    Public Function [Get](Of T)(ByVal f As Func(Of T)) As T
        EnsureStarted()
        Return CType(m_frm.Invoke(f), T)
    End Function

    ''' <summary>True once cond holds (checked on the UI thread), False after the timeout.</summary>
    Public Function WaitFor(ByVal cond As Func(Of Boolean), Optional ByVal iMs As Integer = 15000) As Boolean
        Dim sw As Stopwatch = Stopwatch.StartNew
        Do
            If [Get](cond) Then Return True
            If sw.ElapsedMilliseconds > iMs Then Return False
            Thread.Sleep(100)
        Loop
    End Function

    Public Function Shown() As List(Of String)
        SyncLock m_alShown
            Return m_alShown.ToList
        End SyncLock
    End Function

    ''' <summary>A Friend member (designer control, private handler) of the client, by reflection.</summary>
    Public Function Member(ByVal o As Object, ByVal sName As String) As Object
        Return o.GetType().GetProperty(sName, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(o, Nothing)
    End Function

    Public Sub CallPrivate(ByVal o As Object, ByVal sName As String, ParamArray args() As Object)
        Dim t As Type = If(TypeOf o Is Type, CType(o, Type), o.GetType())
        t.GetMethod(sName, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static).Invoke(If(TypeOf o Is Type, Nothing, o), args)
    End Sub
End Module
