Imports System.IO
Imports System.Reflection

' The jobs that start at Form3's buttons, through their own handlers and dialogs.
Public Class JobTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own folder from NewFolder, and the constructor makes it the
    ''' current directory so relative screen names, as in the Button5 test, resolve inside it.
    ''' </summary>
    Private ReadOnly dir As String = NewFolder()
    Private ReadOnly startDir As String = Directory.GetCurrentDirectory()
    Private ReadOnly form As New Form3()

    Public Sub New()
        ' Said is cleared for each test so that assertions on it see only the messages raised by
        ' that test.
        Said.Clear()
        Directory.SetCurrentDirectory(dir)
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Close()
        ' Restoring the directory saved at construction keeps later tests from running inside a
        ' folder left behind by an earlier one.
        Directory.SetCurrentDirectory(startDir)
    End Sub

    ''' <summary>
    ''' The screen is written into dir with the Form1 form row always first and any extra control
    ''' rows after it in the order given; the returned path is what the tests put into TextBox1 or
    ''' the open dialog.
    ''' </summary>
    Private Function Screen(ByVal name As String, ByVal ParamArray controls()() As String) As String
        Return WriteScreen(dir, name, {Row("form", "Form1", "", "", "Caption = ""Customer""", "Width = 400", "Height = 300")}.Concat(controls).ToArray())
    End Function

    <Fact>
    Public Sub MyApplicationStartsForm3WithItsControls()
        ' The application type is reached by name through reflection because OnCreateMainForm and
        ' MainForm are non-public instance members; invoking the first is what sets the second,
        ' which is then cast to Form3.
        Dim appType As Type = GetType(Form3).Assembly.GetType("vfp2vb_form_converter.My.MyApplication")
        Dim app As Object = Activator.CreateInstance(appType, True)
        appType.GetMethod("OnCreateMainForm", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(app, Nothing)
        Dim main As Form3 = CType(appType.GetProperty("MainForm", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(app), Form3)
        main.Show()
        For Each name As String In {"Button1", "Button2", "Button4", "Button5", "TextBox1", "TextBox2"}
            Assert.True(main.Controls.Find(name, True)(0).Visible, name)
        Next
        Assert.False(main.ProgressBar1.Visible)
        main.Close()
    End Sub

    <Fact>
    Public Sub Button2PutsTheChosenScreenIntoTextBox1()
        Dim scx As String = Screen("cust")
        Answer("Open|" & scx)
        form.Button2.PerformClick()
        Assert.Equal(scx, form.TextBox1.Text)
        ' The private cnv_pathds field is expected to hold the screen's folder in lower case,
        ' hence dir.ToLower.
        Assert.Equal(dir.ToLower, GetType(Form3).GetField("cnv_pathds", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form))
    End Sub

    <Fact>
    Public Sub Button2SaysWhenNoScreenOrNoScxIsChosen()
        File.WriteAllText(Path.Combine(dir, "notes.txt"), "")
        ' The first click cancels the open dialog and the second picks a .txt file; each click
        ' also gets "OK" for its message box, giving two messages in order.
        Answer("Cancel", "OK")
        form.Button2.PerformClick()
        Answer("Open|" & Path.Combine(dir, "notes.txt"), "OK")
        form.Button2.PerformClick()
        Assert.Equal({"No screen file has been selected!.", "You have choose an invalid screen file!."}, Said)
    End Sub

    <Fact>
    Public Sub Button4PutsTheChosenFolderIntoTextBox2()
        Answer("OK")
        form.Button4.PerformClick()
        Assert.Equal(dir, form.TextBox2.Text)
    End Sub

    <Fact>
    Public Sub Button1ConvertsTheChosenScreenIntoTheChosenFolder()
        form.TextBox1.Text = Screen("cust-edit",
            Row("label", "Label1", "Form1", "", "Caption = ""Name""", "Left = 10", "Top = 12"),
            Row("commandbutton", "Command1", "Form1", "PROCEDURE Click" & vbCrLf & "THISFORM.Release" & vbCrLf & "ENDPROC" & vbCrLf, "Caption = ""OK"""))
        ' Confirming Button4's folder dialog first puts dir into TextBox2 as the destination
        ' before Button1 converts.
        Answer("OK")
        form.Button4.PerformClick()
        Answer("OK")
        form.Button1.PerformClick()
        Assert.Equal({"Done"}, Said)
        Assert.Contains("form1_label1.Text = ""Name""", CompileAndOpen(dir, "cust-edit"))
        Assert.Contains("Public Sub form1_command1_click()", File.ReadAllText(Path.Combine(dir, "cust-edit_Module_Main.vb")))
        Assert.Contains("Procedure form1_command1_click", File.ReadAllText(Path.Combine(dir, "cust-edit_DllClass_Main.prg")))
        Assert.False(form.ProgressBar1.Visible)
        ' A marker line is appended to the generated module so that the second conversion shows
        ' what happens to text already in the file.
        File.AppendAllText(Path.Combine(dir, "cust-edit_Module_Main.vb"), "' my own code" & vbCrLf)
        ' After "Yes" to the prompt the second run raises, the expected text keeps the old module
        ' and the marker, followed by a new module whose name has the hyphen turned into an
        ' underscore.
        Answer("Yes", "OK")
        form.Button1.PerformClick()
        ' Line endings are normalised to vbLf so the Contains check does not depend on how the
        ' file's lines were written.
        Dim again As String = File.ReadAllText(Path.Combine(dir, "cust-edit_Module_Main.vb")).Replace(vbCrLf, vbLf)
        Assert.Contains("End Module" & vbLf & vbLf & "' my own code" & vbLf & vbLf & "Public Module cust_edit_Module_Main", again)
    End Sub

    <Fact>
    Public Sub Button5ConvertsSeveralScreensAndLogsAFailingOne()
        ' The destination and error folders are created up front, and their full paths are where
        ' the test then looks for good.vb and bad_Error_Cnv.txt.
        Dim dest As String = Directory.CreateDirectory(Path.Combine(dir, "C:", "vfp2vb_form_converter", "Dest_screens")).FullName
        Dim noconverted As String = Directory.CreateDirectory(Path.Combine(dir, "C:", "vfp2vb_form_converter", "noconverted")).FullName
        Screen("good", Row("label", "Label1", "Form1", "", "Caption = ""Name"""))
        Screen("bad", Row("label", "Label1", "Form1", "", "Left = abc"))
        ' Both screens are named in one quoted, space-separated answer, relative to dir as the
        ' current directory.
        Answer("Open|""good.scx"" ""bad.scx""", "OK")
        form.Button5.PerformClick()
        ' A single "Done" is expected even though bad.scx fails, because its error ends up in the
        ' noconverted folder instead of a message box.
        Assert.Equal({"Done"}, Said)
        Assert.True(File.Exists(Path.Combine(dest, "good.vb")))
        Assert.Contains("abc", File.ReadAllText(Path.Combine(noconverted, "bad_Error_Cnv.txt")))
    End Sub

End Class
