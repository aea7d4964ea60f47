Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Threading

' The rules of Form3.Convert: each screen holds the form and at most four controls, since the
' demo edition keeps a screen's first five objects.
Public Class ConversionTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test writes its screens into its own
    ''' temporary folder and converts them with its own Form3, which stays the same across that
    ''' test's conversions.
    ''' </summary>
    Private ReadOnly dir As String = NewFolder()
    Private ReadOnly form As New Form3()

    Public Sub New()
        ' Said is shared module state, so it is emptied here, and index 0 then means the first
        ' dialog answered in this test.
        Said.Clear()
    End Sub

    ''' <summary>
    ''' Prepends the form row every control's parent path "Form1" refers to; that row is itself one
    ''' of the five objects a screen may hold.
    ''' </summary>
    Private Function Screen(ByVal name As String, ByVal ParamArray controls()() As String) As String
        Return WriteScreen(dir, name, {Row("form", "Form1", "", "", "Caption = ""Customer""", "Width = 400", "Height = 300", "BackColor = 255,255,192")}.Concat(controls).ToArray())
    End Function

    ''' <summary>
    ''' Reads a private instance field of Form3 by reflection; a wrong name makes GetField return
    ''' Nothing and the call then fails.
    ''' </summary>
    Private Function Field(Of T)(ByVal name As String) As T
        Return CType(GetType(Form3).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form), T)
    End Function

    ''' <summary>
    ''' Convert must report success, and the output must then compile and open, so generated code
    ''' that does not compile fails the test inside CompileAndOpen.
    ''' </summary>
    Private Function Converted(ByVal name As String, ByVal ParamArray controls()() As String) As String
        Assert.True(Convert(form, Screen(name, controls), dir))
        Return CompileAndOpen(dir, name)
    End Function

    <Fact>
    Public Sub FormLabelsAndTextBoxesKeepTheirProperties()
        ' The form plus these four controls make five objects, the most a screen keeps.
        Dim vb As String = Converted("texts",
            Row("label", "Label1", "Form1", "", "Caption = ""Name""", "Left = 10", "Top = 12", "Width = 60", "Height = 17", "FontSize = 9"),
            Row("textbox", "Text1", "Form1", "", "Left = 80", "Top = 10", "Width = 200", "ToolTipText = ""Customer name""", "Enabled = .F.", "MaxLength = 30"),
            Row("editbox", "Edit1", "Form1", "", "Left = 80", "Top = 40", "Width = 200", "Height = 60"),
            Row("combobox", "Combo1", "Form1", "", "Left = 80", "Top = 110", "TabIndex = 4"))
        ' The expected sizes are the screen's 400 by 300 plus 5 and 35, which gives 405 and 335.
        Assert.Contains("Me.text = ""Customer""" & vbLf & "Me.width = 405" & vbLf & "Me.height = 335", vb)
        ' The caption is set a second time inside the Load handler, with nothing else between it
        ' and End Sub.
        Assert.Contains("Handles MyBase.Load" & vbLf & "Me.text = ""Customer""" & vbLf & "End Sub", vb)
        Assert.Contains("Me.BackColor = Color.FromArgb(255,255,192)", vb)
        Assert.Contains("form1_label1.Location = New System.Drawing.Point(10, 12)" & vbLf & "form1_label1.Name = ""form1_label1""" & vbLf & "form1_label1.Size = New System.Drawing.Size(60, 17)", vb)
        ' FontSize 9 ends the font constructor's arguments, right before the label's Text line.
        Assert.Contains(" , 9 )" & vbLf & "form1_label1.Text = ""Name""", vb)
        ' Assert.Contains compares case-sensitively, so the lower-case "me." expected for a
        ' textbox differs from the "Me." expected for a button.
        Assert.Contains("me.tooltip1.settooltip(form1_text1, ""Customer name"")", vb)
        Assert.Contains("form1_edit1.Size = New System.Drawing.Size(200, 60)", vb)
        ' An editbox comes out as a multiline text box.
        Assert.Contains("form1_edit1.multiline = True", vb)
        Assert.Contains("form1_combo1.TabIndex = 4", vb)
    End Sub

    <Fact>
    Public Sub ListBoxesButtonsAndCheckBoxesAreCountedApartAndTheSixthObjectIsLeftOut()
        ' The form, two list boxes, a button and a check box make five objects, so Label1 is the
        ' sixth and must not appear anywhere in the output.
        Dim vb As String = Converted("lists",
            Row("listbox", "List1", "Form1", "", "Left = 10", "Top = 10"),
            Row("listbox", "List2", "Form1", "", "Left = 10", "Top = 70"),
            Row("commandbutton", "Command1", "Form1", "PROCEDURE Click" & vbCrLf & "WAIT WINDOW ""hi""" & vbCrLf & "ENDPROC" & vbCrLf, "Caption = ""OK""", "ToolTipText = ""Closes"""),
            Row("checkbox", "Check1", "Form1", "", "Caption = ""Active""", "Left = 100"),
            Row("label", "Label1", "Form1", "", "Caption = ""Sixth"""))
        Assert.Contains("Friend WithEvents form1_list1 As System.Windows.Forms.listbox", vb)
        Assert.Contains("Friend WithEvents form1_list2 As System.Windows.Forms.listbox", vb)
        Assert.Contains("form1_list2.Location = New System.Drawing.Point(10, 70)", vb)
        Assert.Contains("form1_command1.text = ""OK""", vb)
        Assert.Contains("Me.tooltip1.settooltip(form1_command1, ""Closes"")", vb)
        Assert.Contains("form1_check1.Text = ""Active""", vb)
        Assert.DoesNotContain("label1", vb)
        ' The Click procedure goes to the _Module_Main file as a public Sub named after the
        ' control, with the FoxPro WAIT WINDOW line lower-cased and kept only as a comment; the
        ' file's CRLF endings are turned to LF before the match.
        Assert.Contains("Public Sub form1_command1_click()" & vbLf & "'wait window ""hi""", File.ReadAllText(Path.Combine(dir, "lists_Module_Main.vb")).Replace(vbCrLf, vbLf))
    End Sub

    <Fact>
    Public Sub OptionGroupSpinnerImageAndShape()
        Dim vb As String = Converted("options",
            Row("optiongroup", "Optiongroup1", "Form1", "", "ButtonCount = 2", "Option1.Caption = ""Yes""", "Option1.Left = 5", "Option1.Top = 5", "Option1.Name = ""Option1""",
                "Option2.Caption = ""No""", "Option2.Top = 25", "Option2.Name = ""Option2""", "Left = 10", "Top = 10", "Width = 90", "Height = 50", "BackColor = 0,128,255"),
            Row("spinner", "Spinner1", "Form1", "", "Left = 120", "Top = 10", "Width = 60"),
            Row("image", "Image1", "Form1", "", "Picture = ""..\graphics\logo.bmp""", "Left = 200"),
            Row("shape", "Shape1", "Form1", "", "Left = 5", "Top = 100", "Width = 300", "Height = 80"))
        Assert.Contains("form1_optiongroup1_option1.Text = ""Yes""" & vbLf & "Me.form1_optiongroup1.Controls.Add(Me.form1_optiongroup1_option1)", vb)
        ' Option2 gives no Left of its own, and its expected X is 1, while its Top 25 is kept.
        Assert.Contains("form1_optiongroup1_option2.Location = New System.Drawing.Point(1, 25)", vb)
        Assert.Contains("form1_optiongroup1.BackColor = System.Drawing.Color.FromArgb(0,128,255)", vb)
        ' Besides the generated text, Form3's private panels array is checked: its first panel has
        ' taken the group's colour with full alpha.
        Assert.Equal(System.Drawing.Color.FromArgb(255, 0, 128, 255), Field(Of Panel())("panels")(0).BackColor)
        Assert.Contains("form1_spinner1.Size = New System.Drawing.Size(60, ", vb)
        ' The picture path is copied as written, relative parts included.
        Assert.Contains("form1_image1.Imagelocation = ""..\graphics\logo.bmp""", vb)
        ' A shape becomes a group box; the expected text keeps the space written before the line
        ' end.
        Assert.Contains("form1_shape1 = New System.Windows.Forms.groupbox " & vbLf & "form1_shape1.Location = New System.Drawing.Point(5, 100)", vb)
    End Sub

    <Fact>
    Public Sub ContainersHoldTheirControlsAndGridColumnsAreSkipped()
        ' With the column row there are six objects, yet the pageframe is still expected, so the
        ' grid's column is not counted toward the five.
        Dim vb As String = Converted("containers",
            Row("container", "Container1", "Form1", "", "Left = 5", "Top = 5", "Width = 150", "Height = 100"),
            Row("textbox", "Text1", "Form1.Container1", "", "Left = 5", "Top = 5"),
            Row("grid", "Grid1", "Form1", "", "Left = 160", "Top = 5", "Width = 200", "Height = 120"),
            Row("column", "Column1", "Form1.Grid1", "", "Width = 50"),
            Row("pageframe", "Pageframe1", "Form1", "", "PageCount = 2", "Page1.Caption = ""First""", "Page1.Name = ""Page1""", "Page2.Caption = ""Second""", "Page2.Name = ""Page2""", "Top = 130", "Width = 300"))
        Assert.Contains("Me.form1_container1.Controls.Add(Me.form1_container1_text1)", vb)
        Assert.Contains("form1_grid1.Size = New System.Drawing.Size(200, 120)", vb)
        Assert.DoesNotContain("column1", vb)
        ' Each page is added to the tab control before its caption text is set.
        Assert.Contains("Me.form1_pageframe1.controls.Add(Me.form1_pageframe1_page2)" & vbLf & "Me.form1_pageframe1_page2.text = ""Second""", vb)
        Assert.Contains("Friend WithEvents form1_pageframe1_page1 As System.Windows.Forms.TabPage", vb)
        ' The live TabControl's pages carry the generated names as their text, not the captions
        ' First and Second.
        Assert.Equal({"form1_pageframe1_page1", "form1_pageframe1_page2"}, Field(Of TabControl())("TabControls")(0).TabPages.Cast(Of TabPage).Select(Function(t) t.Text))
    End Sub

    <Fact>
    Public Sub ControlsOnAPageGoOnThatPageAndTheNextScreenStartsClean()
        Dim vb As String = Converted("pages",
            Row("pageframe", "Pageframe1", "Form1", "", "PageCount = 2", "Page1.Caption = ""First""", "Page1.Name = ""Page1""", "Page2.Caption = ""Second""", "Page2.Name = ""Page2"""),
            Row("label", "Label1", "Form1.Pageframe1.Page2", "", "Caption = ""On page 2"""))
        Assert.Contains("Me.form1_pageframe1_page2.Controls.Add(Me.form1_pageframe1_page2_label1)", vb)
        ' The same Form3 converts a second screen, so nothing from the pageframe of the first may
        ' be carried over into it.
        vb = Converted("plain", Row("label", "Label2", "Form1", "", "Caption = ""Alone"""))
        Assert.DoesNotContain("pageframe1", vb)
        Assert.Contains("Me.Controls.Add(Me.form1_label2)", vb)
    End Sub

    <Fact>
    Public Sub FontSizesKeepTheirDecimalPointUnderACommaCulture()
        Dim culture As CultureInfo = Thread.CurrentThread.CurrentCulture
        ' German formatting writes 8,5 for 8.5, which would break the generated code, so the font
        ' sizes must still come out with a decimal point.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        Try
            Dim vb As String = Converted("fonts",
                Row("combobox", "Combo1", "Form1", "", "FontSize = 8.5"),
                Row("commandbutton", "Command1", "Form1", "", "Caption = ""OK""", "FontSize = 9.5"),
                Row("optiongroup", "Optiongroup1", "Form1", "", "Option1.Caption = ""Yes""", "Option1.Name = ""Option1"""))
            Assert.Contains(" , 8.5 )" & vbLf & "me.tooltip1.settooltip(form1_combo1", vb)
            Assert.Contains(" , 9.5 )" & vbLf & "Me.tooltip1.settooltip(form1_command1", vb)
            ' The option button sets no FontSize, so the default font's size is expected, written
            ' in invariant form.
            Assert.Contains(" , " & Control.DefaultFont.Size.ToString(CultureInfo.InvariantCulture) & " )" & vbLf & "form1_optiongroup1_option1.Text", vb)
        Finally
            ' Restored in Finally so a failed assert does not leave later code running under the
            ' German culture.
            Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub ErrorPathsLeaveNoNewOutput()
        ' Three runs on one screen: an existing output declined, a missing memo file, then a
        ' missing screen file.
        Dim scx As String = Screen("cust", Row("label", "Label1", "Form1", "", "Caption = ""Name"""))
        ' An earlier cust.vb makes Convert ask whether to overwrite, and the answer No must leave
        ' that file as it was while Convert still returns True.
        File.WriteAllText(Path.Combine(dir, "cust.vb"), "earlier")
        Answer("No")
        Assert.True(Convert(form, scx, dir))
        Assert.Equal("earlier", File.ReadAllText(Path.Combine(dir, "cust.vb")))
        File.Delete(Path.Combine(dir, "cust.vb"))
        ' With the .sct moved away, Convert reports it missing and writes no cust.vb, yet still
        ' returns True.
        File.Move(Path.ChangeExtension(scx, ".sct"), Path.Combine(dir, "cust.bak"))
        Answer("OK")
        Assert.True(Convert(form, scx, dir))
        Assert.False(File.Exists(Path.Combine(dir, "cust.vb")))
        File.Move(Path.Combine(dir, "cust.bak"), Path.ChangeExtension(scx, ".sct"))
        ' Once the .scx itself is deleted, Convert returns False because the screen cannot be
        ' opened.
        File.Delete(scx)
        Answer("OK")
        Assert.False(Convert(form, scx, dir))
        ' Said holds the three message texts in the order the dialogs appeared.
        Assert.Equal("This screen cust.scx is already converted.Do you want to overwrite it?", Said(0))
        Assert.Equal("The file cust.sct of the selected screen does not exist!", Said(1))
        Assert.EndsWith("Screen file could not be opened!.", Said(2))
        Assert.Contains("cust.scx", Said(2))
    End Sub

End Class
