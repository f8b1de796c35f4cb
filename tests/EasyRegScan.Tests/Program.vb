Imports System.Threading

''' <summary>
''' Starts EasyRegScan.exe as a user starts it (its Main, My.Application, frmMain) in an AppDomain of
''' its own, where the exe is the entry assembly, and hands its forms to the test through Ui.
''' </summary>
Public Class Program
    Implements IDisposable

    Public Shared ReadOnly Folder As String = Path.GetDirectoryName(New Uri(GetType(Program).Assembly.CodeBase).LocalPath)
    Public ReadOnly Ui As ProgramForms
    Private ReadOnly domain As AppDomain
    Private ReadOnly main As Thread

    Public Sub New()
        Environment.CurrentDirectory = Folder
        domain = AppDomain.CreateDomain("EasyRegScan", Nothing, New AppDomainSetup With {.ApplicationBase = Folder})
        main = New Thread(Sub() domain.ExecuteAssembly(Path.Combine(Folder, "EasyRegScan.exe")))
        main.Start()
        Ui = CType(domain.CreateInstanceAndUnwrap(GetType(ProgramForms).Assembly.FullName, GetType(ProgramForms).FullName), ProgramForms)
        Ui.WaitForMainForm()
    End Sub

    Public Shared Sub WriteFile(name As String, ParamArray lines As String())
        File.WriteAllLines(Path.Combine(Folder, name), lines)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' After a failed assertion, closing a dialog can lead the program to its next one.
        Dim deadline As Date = Now.AddSeconds(10)
        Do
            Try
                Ui.CloseAll()
            Catch ex As Exception
            End Try
        Loop Until main.Join(500) OrElse Now > deadline
        AppDomain.Unload(domain)
    End Sub
End Class

''' <summary>
''' Lives in the program's AppDomain and works its forms on their own thread, as a user would:
''' clicks, typed text, the list's selection, and the answers to MessageBox, InputBox and the file dialog.
''' </summary>
Public Class ProgramForms
    Inherits MarshalByRefObject

    Private main As Form
    ''' <summary>The stack depth of a call from the main message loop, with no dialog open.</summary>
    Private idleDepth As Integer

    ''' <summary>
    ''' Mono lists the form before its Load has run and its handle is made; until then Invoke runs on
    ''' the caller's thread, so the wait lasts until Invoke is needed.
    ''' </summary>
    Public Sub WaitForMainForm()
        Dim deadline As Date = Now.AddSeconds(30)
        Do While main Is Nothing OrElse Not main.InvokeRequired
            If Now > deadline Then Throw New TimeoutException("frmMain did not open")
            Thread.Sleep(100)
            Try
                main = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Name = "frmMain")
            Catch ex As InvalidOperationException
            End Try
        Loop
        idleDepth = OnUi(Function() New StackTrace().FrameCount)
    End Sub

    Private Function OnUi(Of T)(f As Func(Of T)) As T
        Return CType(main.Invoke(f), T)
    End Function

    Private Function Find(name As String) As Control
        Return main.Controls.Find(name, True)(0)
    End Function

    Private Function Menu() As ContextMenuStrip
        Return Find("lvList").ContextMenuStrip
    End Function

    ''' <summary>Clicks a button or a menu item of the list's context menu, without waiting for it.</summary>
    Public Sub Click(name As String)
        main.BeginInvoke(New Action(Sub()
                                        If Menu().Items.ContainsKey(name) Then
                                            Menu().Items(name).PerformClick()
                                        Else
                                            CType(Find(name), Button).PerformClick()
                                        End If
                                    End Sub))
    End Sub

    Public Sub Type(name As String, text As String)
        main.BeginInvoke(New Action(Sub() Find(name).Text = text))
    End Sub

    Public Sub Check(name As String)
        main.BeginInvoke(New Action(Sub() CType(Find(name), CheckBox).Checked = True))
    End Sub

    Public Function Text(name As String) As String
        Return OnUi(Function() Find(name).Text)
    End Function

    Public Function Enabled(name As String) As Boolean
        Return OnUi(Function() Find(name).Enabled)
    End Function

    Public Function Items() As String()
        Return OnUi(Function() CType(Find("lvList"), ListView).Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
    End Function

    Public Sub SelectItems(ParamArray indices As Integer())
        OnUi(Function()
                 Dim list As ListView = CType(Find("lvList"), ListView)
                 list.SelectedIndices.Clear()
                 For Each i As Integer In indices
                     list.SelectedIndices.Add(i)
                 Next
                 Return True
             End Function)
    End Sub

    Private Function Dialog() As Form
        Return Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f IsNot main AndAlso f.Visible)
    End Function

    ''' <summary>
    ''' Waits for a dialog and gives its caption and message as "caption: message"; "" when none
    ''' opens within the time.
    ''' </summary>
    Public Function WaitForDialog(Optional seconds As Integer = 10) As String
        Dim deadline As Date = Now.AddSeconds(seconds)
        Do
            Dim shown As String = OnUi(Function()
                                           Dim d As Form = Dialog()
                                           If d Is Nothing Then Return Nothing
                                           Dim message As Reflection.FieldInfo = d.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                                           If message IsNot Nothing Then Return d.Text & ": " & CStr(message.GetValue(d))
                                           Return d.Text & ": " & d.Controls.OfType(Of Label).FirstOrDefault()?.Text
                                       End Function)
            If shown IsNot Nothing Then Return shown
            Thread.Sleep(100)
        Loop While Now < deadline
        Return ""
    End Function

    ''' <summary>Presses a button of the open dialog, after typing the input, if any, into its text or file name box.</summary>
    Public Sub Answer(button As String, Optional input As String = Nothing)
        WaitForDialog()
        Dim d As Form = OnUi(Function() Dialog())
        main.BeginInvoke(New Action(Sub()
                                        If input IsNot Nothing Then d.Controls.Cast(Of Control).First(Function(c) TypeOf c Is TextBox OrElse TypeOf c Is ComboBox AndAlso CType(c, ComboBox).DropDownStyle <> ComboBoxStyle.DropDownList).Text = input
                                        d.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = button).PerformClick()
                                    End Sub))
        ' Done when the program shows its next dialog, or is back in its main loop with none.
        Dim deadline As Date = Now.AddSeconds(10)
        Do Until OnUi(Function() If(Dialog() Is Nothing, New StackTrace().FrameCount <= idleDepth, Dialog() IsNot d)) OrElse Now > deadline
            Thread.Sleep(50)
        Loop
    End Sub

    ''' <summary>Closes the open dialogs, or the main form when none is open.</summary>
    Public Sub CloseAll()
        main.BeginInvoke(New Action(Sub()
                                        Dim dialogs As List(Of Form) = Application.OpenForms.Cast(Of Form).Where(Function(f) f IsNot main).ToList()
                                        If dialogs.Count = 0 Then main.Close()
                                        For Each f As Form In dialogs
                                            f.Close()
                                        Next
                                    End Sub))
    End Sub
End Class
