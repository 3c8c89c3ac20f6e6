Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Text
Imports System.Threading

''' <summary>
''' A licence data folder of its own per test, laid down as an installer does: the shipped
''' evaluation files (bin/LicenseTemplate) copied in, then read by the engine.
''' </summary>
Friend Class TrialFolder
    Public ReadOnly Path As String

    Public Sub New()
        Path = IO.Path.Combine(IO.Path.GetTempPath(), "licensing-tests-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path)
        Dim template As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(TrialFolder).Assembly.Location), "LicenseTemplate")
        For Each name As String In {"Fennodex.cfg", "Fennodex.lic"}
            File.Copy(IO.Path.Combine(template, name), IO.Path.Combine(Path, name))
        Next
    End Sub

    Public ReadOnly Property ConfigFile As String
        Get
            Return IO.Path.Combine(Path, "Fennodex.cfg")
        End Get
    End Property

    Public ReadOnly Property UsageFile As String
        Get
            Return IO.Path.Combine(Path, "Fennodex.lic")
        End Get
    End Property

    ''' <summary>
    ''' The manager as a program sets it up before its licence check (EDC 2.0). A program checks
    ''' once per process; the tests share one, so the engine's shared expiry flag starts clear.
    ''' </summary>
    Public Function NewManager() As LicenseManager
        Utilities.GetField("IsLicenseValid").SetValue(Nothing, False)
        Dim manager As New LicenseManager()
        manager.SetLicensePath(Path)
        manager.ProductTitle = "External Data Connector for SharePoint"
        manager.ProductIdentifier = "EDC"
        manager.ProductVersionKey = "2.0"
        Return manager
    End Function

    ''' <summary>Rewrites the usage file with one [DATE] stamp per given day offset from now.</summary>
    Public Sub WriteUsageStamps(ParamArray dayOffsets() As Integer)
        Dim text As String = Decrypt(File.ReadAllText(UsageFile))
        text = String.Join("|", text.Split("|"c).Where(Function(field) Not field.StartsWith("[DATE]")))
        For Each offset As Integer In dayOffsets
            text &= "|[DATE]=[" & Date.Now.AddDays(offset).ToString("G", Globalization.CultureInfo.InvariantCulture) & "]"
        Next
        File.WriteAllText(UsageFile, Encrypt(text))
    End Sub

    ''' <summary>The engine's own cipher (LicenseUtilities.TransformText), as it reads and writes these files.</summary>
    Public Shared Function Decrypt(text As String) As String
        Return CStr(TransformText.Invoke(Nothing, New Object() {1, text}))
    End Function

    Public Shared Function Encrypt(text As String) As String
        Return CStr(TransformText.Invoke(Nothing, New Object() {0, text}))
    End Function

    Private Shared ReadOnly Property TransformText As MethodInfo
        Get
            Return Utilities.GetMethod("TransformText")
        End Get
    End Property

    Private Shared ReadOnly Property Utilities As Type
        Get
            Return GetType(LicenseManager).Assembly.GetType("Licensing.LicenseUtilities")
        End Get
    End Property
End Class

''' <summary>
''' Drives the modal dialogs a test opens: a timer on the test's thread hands the topmost open
''' form to the test's step; a MessageBox is recorded and closed. Actions that open another modal
''' dialog are posted (Click), so the timer keeps ticking inside that dialog's loop.
''' </summary>
Friend Class DialogDriver
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly _timer As New System.Windows.Forms.Timer With {.Interval = 250}
    Private ReadOnly _step As Action(Of Form)
    Private ReadOnly _seen As New List(Of Form)
    Private _ticks As Integer

    Public Sub New(stepAction As Action(Of Form))
        _step = stepAction
        AddHandler _timer.Tick, AddressOf OnTick
        _timer.Start()
    End Sub

    Private Sub OnTick(sender As Object, e As EventArgs)
        _ticks += 1
        If _ticks > 200 Then
            ' Something the test did not expect keeps a dialog open: close them all so it ends and fails.
            For Each form As Form In _seen.Where(Function(f) Not f.IsDisposed).Reverse().ToList()
                form.Close()
            Next
            Return
        End If
        If Application.OpenForms.Count = 0 Then Return
        Dim top As Form = Application.OpenForms(Application.OpenForms.Count - 1)
        If Not _seen.Contains(top) Then _seen.Add(top)
        If top.GetType().Name = "MessageBoxForm" Then
            Messages.Add(CStr(top.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(top)))
            top.Close()
        Else
            _step(top)
        End If
    End Sub

    Public Shared Function Find(Of T As Control)(form As Form, name As String) As T
        Return CType(form.Controls.Find(name, True).Single(), T)
    End Function

    Public Shared Sub Click(form As Form, buttonName As String)
        Dim button As Button = Find(Of Button)(form, buttonName)
        form.BeginInvoke(New Action(AddressOf button.PerformClick))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _timer.Stop()
        _timer.Dispose()
    End Sub
End Class

''' <summary>
''' A minimal SMTP server on loopback that keeps every message it receives; its port is the one
''' the test configuration gives SmtpClient (App.config).
''' </summary>
Friend Class SmtpSink
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly _listener As TcpListener
    Private ReadOnly _received As New ManualResetEvent(False)

    Public Sub New()
        _listener = New TcpListener(IPAddress.Loopback, New Mail.SmtpClient().Port)
        _listener.Start()
        Dim worker As New Thread(AddressOf Serve) With {.IsBackground = True}
        worker.Start()
    End Sub

    Private Sub Serve()
        Try
            Using client As TcpClient = _listener.AcceptTcpClient(), stream As NetworkStream = client.GetStream()
                Dim reader As New StreamReader(stream, Encoding.ASCII)
                Dim writer As New StreamWriter(stream, Encoding.ASCII) With {.AutoFlush = True, .NewLine = vbCrLf}
                writer.WriteLine("220 localhost ESMTP sink")
                Do
                    Dim line As String = reader.ReadLine()
                    If line Is Nothing Then Exit Do
                    Dim verb As String = line.Split(" "c)(0).ToUpperInvariant()
                    If verb = "DATA" Then
                        writer.WriteLine("354 end with .")
                        Dim data As New StringBuilder()
                        Do
                            line = reader.ReadLine()
                            If line Is Nothing OrElse line = "." Then Exit Do
                            data.AppendLine(If(line.StartsWith(".."), line.Substring(1), line))
                        Loop
                        SyncLock Messages
                            Messages.Add(data.ToString())
                        End SyncLock
                        writer.WriteLine("250 queued")
                        _received.Set()
                    ElseIf verb = "QUIT" Then
                        writer.WriteLine("221 bye")
                        Exit Do
                    ElseIf verb = "EHLO" OrElse verb = "HELO" Then
                        writer.WriteLine("250 localhost")
                    Else
                        writer.WriteLine("250 ok")
                    End If
                Loop
            End Using
        Catch ex As Exception When TypeOf ex Is SocketException OrElse TypeOf ex Is IOException OrElse TypeOf ex Is ObjectDisposedException
        End Try
    End Sub

    Public Function WaitForMessage(timeout As TimeSpan) As Boolean
        Return _received.WaitOne(timeout)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _listener.Stop()
    End Sub
End Class
