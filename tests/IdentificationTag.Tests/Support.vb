Imports System.Reflection
Imports System.Text
Imports System.Threading

''' <summary>Test helpers: the printer stand-in, the installed data files and modal boxes.</summary>
Friend Module Support
    Public ReadOnly AppFolder As String = "\Program Files\IdentificationTag\"
    Public ReadOnly BinFolder As String = AppDomain.CurrentDomain.BaseDirectory

    Public Function Sjis(ByVal bytes() As Byte) As String
        Return Encoding.GetEncoding("Shift_JIS").GetString(bytes)
    End Function

    ''' <summary>Installs the shipped data files where the program reads them.</summary>
    Public Sub InstallDataFiles()
        Directory.CreateDirectory(AppFolder)
        For Each strName In {"Message.xml", "SetupInfo.xml", "ProductInfo.xml"}
            File.Copy(Path.Combine(BinFolder, strName), AppFolder & strName, True)
        Next
    End Sub

    Public Function LoadedMsgInfo() As clsMsgInfo
        Dim objMsgInfo As New clsMsgInfo
        Assert.Equal(0, objMsgInfo.LoadMsgInfoData(Path.Combine(BinFolder, "Message.xml"), New clsMsg))
        Return objMsgInfo
    End Function

    Public Function MsgText(ByVal strMsgNo As String) As String
        Dim objMsg As New clsMsg
        LoadedMsgInfo().SearchMsg(strMsgNo, objMsg)
        Return objMsg.Msg
    End Function

    Public Function PrivateField(ByVal obj As Object, ByVal strName As String) As Object
        Return obj.GetType().GetField(strName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(obj)
    End Function

    ''' <summary>
    ''' Runs act on the calling (UI) thread and answers, from a Timer on that thread, each modal form that
    ''' it opens: the next of answers in turn, OK when none is left. Returns the message boxes' texts.
    ''' </summary>
    Public Function Answering(ByVal act As Action, ByVal ParamArray answers() As Action(Of Form)) As List(Of String)
        Dim lstTexts As New List(Of String)
        Dim queAnswers As New Queue(Of Action(Of Form))(answers)
        Dim setSeen As New HashSet(Of Form)
        Using objTimer As New System.Windows.Forms.Timer With {.Interval = 50}
            AddHandler objTimer.Tick,
                Sub()
                    For Each objForm In Application.OpenForms.Cast(Of Form).ToList()
                        If objForm.Modal AndAlso objForm.Visible AndAlso setSeen.Add(objForm) Then
                            Dim objText = objForm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                            If objText IsNot Nothing Then lstTexts.Add(CStr(objText.GetValue(objForm)))
                            Dim objAnswer As Action(Of Form) = If(queAnswers.Count > 0, queAnswers.Dequeue(), Press(DialogResult.OK))
                            objForm.BeginInvoke(Sub() objAnswer(objForm))
                        End If
                    Next
                End Sub
            objTimer.Start()
            act()
        End Using
        Return lstTexts
    End Function

    ''' <summary>An answer that closes a message box with the given result.</summary>
    Public Function Press(ByVal result As DialogResult) As Action(Of Form)
        Return Sub(objForm) objForm.DialogResult = result
    End Function
End Module

''' <summary>
''' The printer stand-in as stubs/start.sh runs it: socat links a pseudo-terminal at Link and appends
''' what the program sends to a file. Opening the port needs the preload library (LD_PRELOAD).
''' </summary>
Friend Class PrinterStandIn
    Implements IDisposable
    Public ReadOnly Link As String
    Private ReadOnly m_strOut As String
    Private ReadOnly m_objSocat As Process

    Public Sub New(ByVal strLink As String)
        Link = strLink
        m_strOut = strLink & ".out"
        File.Delete(strLink)
        File.Delete(m_strOut)
        m_objSocat = Process.Start(New ProcessStartInfo("socat",
            String.Format("-u ""PTY,link={0},raw,echo=0,wait-slave"" ""OPEN:{1},creat,append""", strLink, m_strOut)) With {.UseShellExecute = False})
        Dim dtmLimit = Date.Now.AddSeconds(10)
        While Not File.Exists(strLink) AndAlso Date.Now < dtmLimit
            Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>What arrived: all of it once the port is closed, or once strLast has come.</summary>
    Public Function Received(Optional ByVal strLast As String = Nothing) As Byte()
        Dim dtmLimit = Date.Now.AddSeconds(15)
        Do
            Dim bytes = If(File.Exists(m_strOut), File.ReadAllBytes(m_strOut), New Byte() {})
            If If(strLast Is Nothing, m_objSocat.HasExited, Sjis(bytes).Contains(strLast)) OrElse Date.Now > dtmLimit Then Return bytes
            Thread.Sleep(50)
        Loop
    End Function

    Public Sub Clear()
        File.WriteAllBytes(m_strOut, New Byte() {})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not m_objSocat.HasExited Then m_objSocat.Kill()
        m_objSocat.WaitForExit()
    End Sub
End Class

''' <summary>
''' The running program: frmMain.Main on a UI thread of its own, with the shipped data files installed
''' and the printer stand-in on SetupInfo's PortName (COM1) in the working folder.
''' </summary>
Public Class RunningProgram
    Implements IDisposable
    Friend ReadOnly Printer As PrinterStandIn
    Friend Form As frmMain
    Private ReadOnly m_objThread As Thread
    Private ReadOnly m_intScanner As Integer

    <Runtime.InteropServices.DllImport("libc")>
    Private Shared Function pipe(ByVal fds() As Integer) As Integer
    End Function
    <Runtime.InteropServices.DllImport("libc")>
    Private Shared Function dup2(ByVal oldfd As Integer, ByVal newfd As Integer) As Integer
    End Function
    <Runtime.InteropServices.DllImport("libc")>
    Private Shared Function write(ByVal fd As Integer, ByVal buf() As Byte, ByVal count As IntPtr) As IntPtr
    End Function

    Public Sub New()
        InstallDataFiles()
        Environment.CurrentDirectory = BinFolder
        Printer = New PrinterStandIn(Path.Combine(BinFolder, "COM1"))
        ' The scanner stand-in reads standard input: a pipe takes its place.
        Dim fds(1) As Integer
        pipe(fds)
        dup2(fds(0), 0)
        m_intScanner = fds(1)
        m_objThread = New Thread(AddressOf frmMain.Main)
        m_objThread.SetApartmentState(ApartmentState.STA)
        m_objThread.Start()
        Dim dtmLimit = Date.Now.AddSeconds(30)
        While Form Is Nothing AndAlso Date.Now < dtmLimit
            Thread.Sleep(100)
            Form = Application.OpenForms.OfType(Of frmMain).FirstOrDefault(Function(f) f.IsHandleCreated AndAlso f.Visible)
        End While
        ' Mono shows the form before frmMain_Load has run: the printer name, shown last, marks its end.
        WaitFor(Function() Form.lblSelectedPrinter.Text <> "")
        ' Application.Exit is counted and kept from ending the program, so that later tests still run.
        AddHandler Form.FormClosing,
            Sub(sender, e)
                If e.CloseReason = CloseReason.ApplicationExitCall Then
                    ExitRequests += 1
                    e.Cancel = True
                End If
            End Sub
    End Sub

    Friend ExitRequests As Integer

    ''' <summary>Waits, up to 15 seconds, until done holds on the UI thread.</summary>
    Friend Sub WaitFor(ByVal done As Func(Of Boolean))
        Dim dtmLimit = Date.Now.AddSeconds(15)
        While Not OnUi(done) AndAlso Date.Now < dtmLimit
            Thread.Sleep(50)
        End While
    End Sub

    ''' <summary>Scans a barcode: one line to the scanner stand-in.</summary>
    Friend Sub Scan(ByVal strBarcode As String)
        Dim bytes = Encoding.ASCII.GetBytes(strBarcode & vbLf)
        write(m_intScanner, bytes, New IntPtr(bytes.Length))
    End Sub

    ''' <summary>Runs act on the program's UI thread.</summary>
    Friend Sub OnUi(ByVal act As Action)
        Form.Invoke(act)
    End Sub

    Friend Function OnUi(Of T)(ByVal fn As Func(Of T)) As T
        Return DirectCast(Form.Invoke(fn), T)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Form IsNot Nothing AndAlso Not Form.IsDisposed Then OnUi(Sub() Form.Close())
        m_objThread.Join(10000)
        Printer.Dispose()
    End Sub
End Class
