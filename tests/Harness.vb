Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports ASCOM.Interface

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Joins the driver as a client does, with the relay box of the D2XX stand-in, and answers its
''' windows as a user would.
''' </summary>
Module Harness

    Public Const DriverKey As String = "Software\FensatiaAstro\USBGuider"
    Public Const Devices As String = "FT232R USB UART;USB-Guider 1.0"

    ''' <summary>
    ''' A new driver, created by its ProgID, on a known registry state: the driver's key deleted,
    ''' then the given settings stored, in pairs of name and value.
    ''' </summary>
    Function NewDriver(ByVal ParamArray Settings() As Object) As ITelescope
        Registry.CurrentUser.DeleteSubKeyTree(DriverKey, False)
        Using Key As RegistryKey = Registry.CurrentUser.CreateSubKey(DriverKey)
            For I As Integer = 0 To Settings.Length - 1 Step 2
                Key.SetValue(Settings(I), Settings(I + 1))
            Next
        End Using
        Environment.SetEnvironmentVariable("FTD2XX_DEVICES", Devices)
        Return CType(CreateObject("ASCOM.UsbGuider.Telescope"), ITelescope)
    End Function

    Function Stored(ByVal Name As String) As Object
        Return Registry.GetValue("HKEY_CURRENT_USER\" & DriverKey, Name, Nothing)
    End Function

    ''' <summary>
    ''' Runs Action while a Windows Forms timer on this thread answers each window that opens: a
    ''' message box is read and closed, any other window goes to Answer (closed when there is none).
    ''' Returns the texts of the windows.
    ''' </summary>
    Function Answering(ByVal Action As Action, Optional ByVal Answer As Action(Of Form) = Nothing) As List(Of String)
        Dim Texts As New List(Of String)
        Dim Answered As New List(Of Form)
        Dim Clock As New Timer With {.Interval = 100}
        AddHandler Clock.Tick,
            Sub()
                For Each Window As Form In Application.OpenForms.Cast(Of Form).ToList()
                    If Window.Visible AndAlso Not Answered.Contains(Window) Then
                        Answered.Add(Window)
                        Clock.Stop()
                        Dim Message = Window.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                        Texts.Add(If(Message Is Nothing, Window.Text, Message.GetValue(Window)))
                        If Answer Is Nothing Or Message IsNot Nothing Then Window.Close() Else Answer(Window)
                        Clock.Start()
                    End If
                Next
            End Sub
        Clock.Start()
        Try
            Action()
        Finally
            Clock.Dispose()
        End Try
        Return Texts
    End Function

    Function Connect(ByVal Driver As ITelescope) As List(Of String)
        Return Answering(Sub() Driver.Connected = True)
    End Function

    ''' <summary>
    ''' Opens the setup window and lets Answer act on it as a user; the user's last step is
    ''' Answer's own click on OK or Cancel.
    ''' </summary>
    Sub Setup(ByVal Driver As ITelescope, ByVal Answer As Action(Of Form))
        Answering(Sub() Driver.SetupDialog(), Answer)
    End Sub

    Function Find(Of T As Control)(ByVal Window As Form, ByVal Name As String) As T
        Return CType(Window.Controls.Find(Name, True)(0), T)
    End Function

    Sub Press(ByVal Window As Form, ByVal Name As String, ByVal Down As Boolean)
        Dim Handler As String = If(Down, "OnMouseDown", "OnMouseUp")
        GetType(Control).GetMethod(Handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            Invoke(Find(Of Button)(Window, Name), {New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
    End Sub

    ''' <summary>
    ''' Waits until Condition holds, for five seconds at most, while this thread's windows go on
    ''' answering their messages.
    ''' </summary>
    Function Until(ByVal Condition As Func(Of Boolean), Optional ByVal Seconds As Integer = 5) As Boolean
        Dim Limit As Date = Date.Now.AddSeconds(Seconds)
        Do Until Condition() Or Date.Now > Limit
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Return Condition()
    End Function

End Module

''' <summary>
''' What the D2XX stand-in prints for each byte written, read from standard output while it lives:
''' the device, the milliseconds since it was opened, and its lines.
''' </summary>
Class Relays
    Implements IDisposable

    Private ReadOnly Output As New StringWriter
    Private ReadOnly Writer As TextWriter = TextWriter.Synchronized(Output)
    Private ReadOnly Saved As TextWriter = Console.Out

    Sub New()
        Console.SetOut(Writer)
    End Sub

    Function Writes() As List(Of (Device As String, Ms As Long, Lines As Integer))
        Dim Found As New List(Of (Device As String, Ms As Long, Lines As Integer))
        Dim Text As String
        ' The synchronized writer holds its own lock while it writes.
        SyncLock Writer
            Text = Output.ToString()
        End SyncLock
        For Each Line As Match In Regex.Matches(Text, "^(.+) (\d+) ms 0x([0-9A-F]{2})\r?$", RegexOptions.Multiline)
            Found.Add((Line.Groups(1).Value, CLng(Line.Groups(2).Value), Convert.ToInt32(Line.Groups(3).Value, 16)))
        Next
        Return Found
    End Function

    Function Bytes() As Integer()
        Return Writes().Select(Function(W) W.Lines).ToArray()
    End Function

    Function WaitFor(ByVal Count As Integer) As Integer()
        Until(Function() Writes().Count >= Count)
        Return Bytes()
    End Function

    Sub Dispose() Implements IDisposable.Dispose
        Console.SetOut(Saved)
    End Sub

End Class
