Option Strict Off
Imports System.Reflection
Imports System.Text
Imports System.Threading
Imports Npgsql

''' <summary>A test: runs in a process of its own with Args as the program's command line.</summary>
<AttributeUsage(AttributeTargets.Method)>
Public Class TestAttribute
    Inherits Attribute
    Public Args As String = ""
End Class

''' <summary>
''' Runs every &lt;Test&gt; method in a child process of its own (the program keeps its state in
''' module globals and may End the process), then prints "N passed, N failed".
''' </summary>
Public Module TestRunner

    Public ReadOnly Dir As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly SJIS As Encoding = Encoding.GetEncoding("Shift_JIS")
    Public ReadOnly TestDb As String = "Host=127.0.0.1;Port=5432;Username=h7633dk;Password=h7633dk;Database=" &
                                       If(Environment.GetEnvironmentVariable("H7633DK_TEST_DB"), "h7633dk_test")

    <STAThread>
    Public Function Main() As Integer
        Dim child = Environment.GetEnvironmentVariable("H7633DK_TEST")
        If child <> "" Then Return RunChild(child)
        Dim filter = Environment.GetEnvironmentVariable("H7633DK_TEST_FILTER")
        Dim passed = 0, failed = 0
        For Each m In Tests()
            If filter <> "" AndAlso Not m.Name.Contains(filter) Then Continue For
            Dim output As String = ""
            Dim ok = RunInChild(m, output)
            Console.WriteLine(If(ok, "ok    ", "FAIL  ") & m.DeclaringType.Name & "." & m.Name)
            If ok Then passed += 1 Else failed += 1 : Console.WriteLine(output)
        Next
        Console.WriteLine($"{passed} passed, {failed} failed")
        Return If(failed = 0 AndAlso passed > 0, 0, 1)
    End Function

    Private Function Tests() As IEnumerable(Of MethodInfo)
        Return From t In GetType(TestRunner).Assembly.GetTypes()
               From m In t.GetMethods(BindingFlags.Public Or BindingFlags.Static)
               Where m.GetCustomAttribute(Of TestAttribute)() IsNot Nothing
               Order By t.Name, m.MetadataToken Select m
    End Function

    Private Function RunInChild(m As MethodInfo, ByRef output As String) As Boolean
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(Dir, "H7633DK.Tests.exe") & """ " & m.GetCustomAttribute(Of TestAttribute)().Args) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True, .WorkingDirectory = Dir}
        psi.EnvironmentVariables("H7633DK_TEST") = m.DeclaringType.FullName & "." & m.Name
        Using p = Process.Start(psi)
            Dim err = p.StandardError.ReadToEndAsync()
            Dim out = p.StandardOutput.ReadToEndAsync()
            If Not p.WaitForExit(90000) Then p.Kill() : output = "timed out" : Return False
            output = out.Result & err.Result
            Return p.ExitCode = 0 AndAlso Not output.Contains("FAIL:") AndAlso
                   (output.Contains("PASS") OrElse output.Contains("END-EXPECTED"))
        End Using
    End Function

    Private Function RunChild(name As String) As Integer
        Dim i = name.LastIndexOf("."c)
        Dim m = GetType(TestRunner).Assembly.GetType(name.Substring(0, i)).GetMethod(name.Substring(i + 1))
        Try
            Ui.Init()
            m.Invoke(Nothing, Nothing)
            Ui.Finish()
            Console.WriteLine("PASS")
            Return 0
        Catch ex As Exception
            Dim e = ex
            Do While TypeOf e Is TargetInvocationException AndAlso e.InnerException IsNot Nothing
                e = e.InnerException
            Loop
            Console.WriteLine("FAIL: " & e.GetType().Name & ": " & e.Message)
            Try
                Console.WriteLine(e.StackTrace)
            Catch
            End Try
            Return 1
        End Try
    End Function

#Region "Checks"
    Public Sub Check(cond As Boolean, what As String)
        If Not cond Then Throw New Exception(what)
    End Sub

    Public Sub Equal(expected As Object, actual As Object, Optional what As String = "")
        If Not Object.Equals(expected, actual) Then Throw New Exception($"{what} expected <{expected}> but was <{actual}>")
    End Sub
#End Region

#Region "Fixture: settings file, database, program start"
    ''' <summary>Writes INI\DBinit.xml from the shipped sample, pointed at the test database.</summary>
    Public Sub WriteSettings(Optional change As Action(Of XElement) = Nothing)
        Dim x = XDocument.Parse(File.ReadAllText(Path.Combine(Dir, "TestData", "DBinit.xml"), SJIS))
        x.Root.Element("Xmlオラクル").Value = TestDb
        If change IsNot Nothing Then change(x.Root)
        Directory.CreateDirectory(Path.Combine(Dir, "INI"))
        Using w As New StreamWriter(IniFile("DBinit.xml"), False, SJIS)
            x.Save(w)
        End Using
    End Sub

    Public Function IniFile(name As String) As String
        Return Path.Combine(Dir, "INI", name)
    End Function

    Public ReadOnly Property ScreenFile As String
        Get
            Return IniFile("H7633DK_発注入庫残集計.xml")
        End Get
    End Property

    ''' <summary>Fresh schema (system row, messages) with two stores, three brands and two seasons.</summary>
    Public Sub ResetDb()
        Sql(File.ReadAllText(Path.Combine(Dir, "DB", "H7633DK_schema.sql")))
        Sql("INSERT INTO TENPO VALUES (1, '本店'), (2, '駅前店');" &
            "INSERT INTO MAKER VALUES (101, 'アルファ'), (102, 'ベータ'), (103, 'ガンマ');" &
            "INSERT INTO KISETU VALUES (1, '春夏'), (2, '秋冬')")
    End Sub

    Public Sub Sql(text As String, ParamArray values() As Object)
        Using cn As New NpgsqlConnection(TestDb)
            cn.Open()
            Using cmd As New NpgsqlCommand(text, cn)
                For n = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("p" & n, values(n))
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>An order line: store, brand, season, delivery date, ordered, received, unit price.</summary>
    Public Sub Order(tenpo As Integer, maker As Integer, kisetu As Integer, ndate As Integer, kosu As Integer, sikosu As Integer, ukin As Decimal)
        Sql("INSERT INTO HACYU (TENPO, MAKER, KISETU, NDATE, KOSU, SIKOSU, UKIN) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)",
            tenpo, maker, kisetu, ndate, kosu, sikosu, ukin)
    End Sub

    ''' <summary>Settings, fresh database and no screen definition: the usual start.</summary>
    Public Sub Prepare(Optional change As Action(Of XElement) = Nothing)
        WriteSettings(change)
        ResetDb()
        If File.Exists(ScreenFile) Then File.Delete(ScreenFile)
    End Sub

    ''' <summary>Starts the program through its own entry point (the application framework) and
    ''' returns when it has ended; the driver acts as the user meanwhile.</summary>
    Public Sub RunProgram(driver As Action)
        Ui.Start(driver)
        GetType(H7633DK.mFrmH7633DK).Assembly.EntryPoint.Invoke(Nothing, New Object() {Environment.GetCommandLineArgs().Skip(1).ToArray()})
    End Sub
#End Region

End Module

''' <summary>
''' The user: a thread that waits for windows of the running program and works them through the
''' UI thread, as keys, clicks and typing would.
''' </summary>
Public Module Ui

    Private pump As Control
    Private worker As Thread
    Private failure As Exception
    Public ReadOnly Log As New List(Of String)

    Public Sub Init()
        pump = New Control()
        pump.CreateControl()
    End Sub

    Public Sub Start(driver As Action)
        worker = New Thread(Sub()
                                Try
                                    driver()
                                Catch ex As Exception
                                    failure = ex
                                    Console.WriteLine("FAIL: driver: " & ex.ToString())
                                    Console.Out.Flush()
                                    Environment.Exit(1)
                                End Try
                            End Sub) With {.IsBackground = True}
        worker.Start()
    End Sub

    ''' <summary>After the program ended: the driver must have finished its script.</summary>
    Public Sub Finish()
        If worker IsNot Nothing AndAlso Not worker.Join(20000) Then Throw New Exception("the program ended before the user's steps were done")
        If failure IsNot Nothing Then Throw failure
    End Sub

    Public Function Run(Of T)(f As Func(Of T)) As T
        Return CType(pump.Invoke(f), T)
    End Function

    Public Sub Run(a As Action)
        pump.Invoke(a)
    End Sub

    Public Function WaitFor(Of T As Class)(f As Func(Of T), what As String, Optional seconds As Integer = 30) As T
        Dim limit = Date.Now.AddSeconds(seconds)
        Do
            Dim r = Run(f)
            If r IsNot Nothing Then Return r
            If Date.Now > limit Then Throw New Exception("timed out waiting for " & what)
            Thread.Sleep(100)
        Loop
    End Function

    Public Sub WaitUntil(f As Func(Of Boolean), what As String, Optional seconds As Integer = 30)
        WaitFor(Function() If(f(), "", Nothing), what, seconds)
    End Sub

    Public Function OpenForm(Of T As Form)() As T
        Return WaitFor(Function() Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible), GetType(T).Name)
    End Function

    Private Function Internal(o As Object, field As String) As Object
        Dim t = o.GetType()
        Do While t.GetField(field, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic) Is Nothing
            t = t.BaseType
        Loop
        Return t.GetField(field, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(o)
    End Function

    Private Function OpenOf(typeName As String) As Form
        Return Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.GetType().Name = typeName)
    End Function

    ''' <summary>Waits for a message box, answers it with its first button, returns its text.</summary>
    Public Function Message() As String
        Dim box = WaitFor(Function() OpenOf("MessageBoxForm"), "a message box")
        Return Run(Function()
                       Dim text = CStr(Internal(box, "msgbox_text"))
                       CType(Internal(box, "buttons"), Button())(0).PerformClick()
                       Return text
                   End Function)
    End Function

    ''' <summary>Waits for the save dialog; types a file name and saves, or cancels it (Nothing).</summary>
    Public Function SaveAs(fileName As String) As String
        Dim dlg = WaitFor(Function() OpenOf("DialogForm"), "the save dialog")
        Return Run(Function()
                       Dim owner = Internal(dlg, "owner")
                       Dim combo = CType(Internal(owner, "fileNameComboBox"), ComboBox)
                       Dim proposed = combo.Text
                       If fileName Is Nothing Then
                           CType(Internal(owner, "cancelButton"), Button).PerformClick()
                       Else
                           combo.Text = fileName
                           CType(Internal(owner, "openSaveButton"), Button).PerformClick()
                       End If
                       Return CStr(Internal(owner, "initialDirectory")) & "|" & proposed
                   End Function)
    End Function

    ''' <summary>A function key (1..12 = F1..F12, 13..24 = Shift+F1..F12) pressed on a form.</summary>
    Public Sub Key(f As Form, n As Integer)
        Dim k = CType(Keys.F1 + (n - 1) Mod 12, Keys) Or If(n > 12, Keys.Shift, Keys.None)
        Run(Sub() f.GetType().GetMethod("OnKeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(f, New Object() {New KeyEventArgs(k)}))
    End Sub

    ''' <summary>The same key, without waiting for what it starts (a key that opens a modal window);
    ''' the thread returned ends when the key's work has ended.</summary>
    Public Function KeyNoWait(f As Form, n As Integer) As Thread
        Dim t As New Thread(Sub() Key(f, n)) With {.IsBackground = True}
        t.Start()
        Return t
    End Function

    ''' <summary>Says that the program is now expected to end the process itself.</summary>
    Public Sub ExpectEnd()
        Console.WriteLine("END-EXPECTED")
        Console.Out.Flush()
    End Sub

End Module
