' Builds Windows Forms controls from text-valued attributes and writes Visual Basic source text
' for a form and its routines. Each Add_to_* method creates one control and sets its position,
' size and tab index, and for some controls its font, caption and tooltip, from string arguments,
' with defaults for empty values. It then stores the control in a form-level array at that array's
' running counter. CreateVbFile writes a designer-style partial class and passes those arrays to
' writer routines in a fixed order: first for the setup statements inside InitializeComponent,
' then for the field declarations. write_methods sits between Write_header_File and
' Write_End_File, called with the same Boolean, and turns a block of procedure text into either
' Visual Basic Subs or procedure-style text.
Partial Class Form3
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Running counters, one per control array: labels uses l, texts x, DataGrids g, checks h,
    ''' panels n, grpboxes gp, Picts pic, radios rd and spinners spn. Each Add_to_* method fills the
    ''' slot at its counter and then increments it, so a counter holds how many controls of that
    ''' kind have been added.
    ''' </summary>
    Private l As Integer
    Private x As Integer
    Private g As Integer
    Private h As Integer
    Private n As Integer
    Private gp As Integer
    Private pic As Integer
    Private rd As Integer
    Private spn As Integer
    ''' <summary>
    ''' The Add_to_* methods write to these arrays by index and never resize them, so each array
    ''' must already have room for every control added to it.
    ''' </summary>
    Private labels() As Label
    Private texts() As TextBox
    Private radios() As RadioButton
    Private spinners() As NumericUpDown
    Private combos() As ComboBox
    Private Cmds() As Button
    Private checks() As CheckBox
    Private listboxes() As ListBox
    Private TabControls() As TabControl
    Private Picts() As PictureBox
    Private panels() As Panel
    Private grpboxes() As GroupBox
    Private DataGrids() As DataGridView
    ''' <summary>
    ''' Shared tooltip component on which the check, radio and text builders register each control's
    ''' tooltip, so it must exist before those methods run.
    ''' </summary>
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    ''' <summary>
    ''' Writes a complete partial class whose name comes from myfilename_s. The Dispose override
    ''' comes first, then InitializeComponent with the form properties and every control's setup,
    ''' then the ToolTip1 and control field declarations inside the Designer region, and finally the
    ''' load routine before End Class.
    ''' </summary>
    Private Sub CreateVbFile(ByVal f As System.IO.StreamWriter)


        f.WriteLine("<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _")
        f.WriteLine("Partial Class " + myfilename_s)
        f.WriteLine("Inherits System.Windows.Forms.Form")
        f.WriteLine("#Region ""Designer""")
        f.WriteLine("<System.Diagnostics.DebuggerNonUserCode()> _")
        f.WriteLine("Protected Overrides Sub Dispose(ByVal disposing As Boolean)")
        f.WriteLine("If Disposing AndAlso components IsNot Nothing Then")
        f.WriteLine("components.Dispose()")
        f.WriteLine("End If")
        f.WriteLine("MyBase.Dispose(Disposing)")
        f.WriteLine("End Sub")
        f.WriteLine("Dim st_lang As Integer")
        f.WriteLine("'Required by the Windows Form Designer")
        f.WriteLine("Private components As System.ComponentModel.IContainer")
        f.WriteLine("<System.Diagnostics.DebuggerStepThrough()> _")
        f.WriteLine("Private Sub InitializeComponent()")
        f.WriteLine("Me.components = New System.ComponentModel.Container")
        f.WriteLine("st_lang = 2")
        ' The form name is wrapped in quotes here, but the caption, width and height are written
        ' as they stand, so they must already be valid Visual Basic expression text.
        f.WriteLine("Me.name = """ + frm_name + """")
        f.WriteLine("Me.text = " + frm_caption)
        f.WriteLine("Me.width = " + frm_width)
        f.WriteLine("Me.height = " + frm_height)
        f.WriteLine("Me.SuspendLayout()")
        f.WriteLine("Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)")
        ' Counts the commas in frm_backcolor. For example, "255,0,0" gives 2 and writes
        ' Me.BackColor = Color.FromArgb(255,0,0), while a value with no comma writes no BackColor
        ' line at all.
        Dim ss As String = frm_backcolor
        Dim i As Integer = 0
        Do While ss.IndexOf(",") > -1
            ss = ss.Substring(ss.IndexOf(",") + 1)
            i += 1
        Loop
        If i > 0 Then
            f.WriteLine("Me.BackColor = Color.FromArgb(" + frm_backcolor + ")")
        End If
        ' The order of these calls fixes the order of the generated statements. The panels are
        ' handled once before the other controls with True and once after them with False.
        Declare_panels(f, panels)
        Write_TabControls(f, TabControls)
        Write_panels(f, panels, True)
        Write_Labels(f, labels)
        Write_texts(f, texts)
        Write_combos(f, combos)
        Write_DataGrids(f, DataGrids)
        Write_cmds(f, Cmds)
        Write_checks(f, checks)
        Write_radios(f, radios)
        Write_grpboxes(f, grpboxes)
        Write_spinner(f, spinners)
        Write_listboxes(f, listboxes)
        Write_pictures(f, Picts)
        Write_panels(f, panels, False)
        f.WriteLine("Me.ResumeLayout(False)")
        f.WriteLine("End Sub")
        ' Field declarations are written after InitializeComponent ends, but still inside the
        ' Designer region.
        f.WriteLine("Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip")
        write_declaration_labels(f, labels)
        write_declaration_texts(f, texts)
        write_declaration_combos(f, combos)
        write_declaration_cmds(f, Cmds)
        write_declaration_checks(f, checks)
        write_declaration_radios(f, radios)
        write_declaration_Datagrids(f, DataGrids)
        write_declaration_TabControls(f, TabControls)
        write_declaration_panels(f, panels)
        write_declaration_grpboxes(f, grpboxes)
        write_declaration_spinners(f, spinners)
        write_declaration_listboxes(f, listboxes)
        write_declaration_pictures(f, Picts)
        f.WriteLine("#End Region")
        Create_proc_load(f)
        f.WriteLine("End Class")
    End Sub
    ''' <summary>
    ''' Splits frm_methodes into lines and lowercases each one. A line containing "procedure" starts
    ''' a routine named obj_name, an underscore and the rest of that line, and every other line is
    ''' copied as a body line. When stype is True the output is Subs with each body line turned into
    ''' a Visual Basic comment; otherwise it is Procedure/EndProc text.
    ''' </summary>
    Private Sub write_methods(ByVal fmethods As System.IO.StreamWriter,
                       ByVal obj_name As String, ByVal frm_methodes As String, ByVal stype As Boolean)
        Dim i As Integer = 0
        Dim z As Integer = 0
        Dim procname As String
        Dim line As String
        Dim sfoundendproc As Boolean = False
        Dim inproc As Integer = 0
        ' Splitting on vbCr alone leaves the vbLf of each CrLf at the start of the next line. That
        ' is why later lines are checked for a leading vbLf.
        Dim lignes() As String = frm_methodes.Split(vbCr)
        For i = 0 To lignes.GetUpperBound(0)
            line = lignes(i)
            line = line.ToLower()
            ' Because of the leading vbLf, "endproc" on a line after the first is found at index
            ' 1, which passes the greater-than-zero test.
            If (line.IndexOf("endproc") > 0) Then
                inproc = 0
                sfoundendproc = True
            End If
            ' A "procedure" line opens a new routine only while inproc is 0, which is at the start
            ' or after an "endproc" line. Otherwise it is copied as a body line.
            If (line.IndexOf("procedure") >= 0) And (inproc = 0) Then
                inproc = 1
                ' For example, obj_name "cmd1" and the line "procedure text1.valid" give the
                ' routine name "cmd1_text1_valid". Trim also removes the leading vbLf here.
                line = line.Replace("procedure", "").Trim()
                line = line.Replace(".", "_")
                procname = obj_name + "_" + line
                ' The first routine has nothing open before it, so no closer is written and the
                ' count is raised instead. Every later routine first closes the one before it.
                If z > 0 Then
                    If stype = True Then
                        fmethods.WriteLine("End Sub" + vbCrLf)
                    Else
                        ' sfoundendproc is never reset, so once any "endproc" line is seen, no
                        ' further EndProc closers are added.
                        If Not sfoundendproc Then
                            fmethods.WriteLine("EndProc" + vbCrLf)
                        End If
                    End If
                Else
                    z += 1
                End If
                If stype = True Then
                    fmethods.WriteLine("Public Sub " + procname + "()")
                Else
                    fmethods.WriteLine("Procedure " + procname)
                End If
            Else
                ' Removes the leading vbLf before writing, so the body line is trimmed and printed
                ' without the break left over from the split.
                Dim startx As Boolean = line.StartsWith(vbLf)
                Dim am As String = ""
                If stype = True Then
                    ' When stype is True, body lines get an apostrophe, so they become comments
                    ' inside the generated Sub.
                    am = "'"
                Else
                    am = ""

                End If
                If startx Then
                    fmethods.WriteLine(am + line.Substring(1).Trim())
                Else
                    fmethods.WriteLine(am + line.Trim())
                End If
            End If

        Next
        ' Closes the last routine with the same rules used between routines.
        If stype = True Then
            fmethods.WriteLine("End Sub" + vbCrLf)
        Else
            If Not sfoundendproc Then
                fmethods.WriteLine("EndProc" + vbCrLf)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Opens the routine file. True gives a Visual Basic module named after myfilename_s, and False
    ''' gives a DEFINE CLASS header. The matching Write_End_File call must use the same flag.
    ''' </summary>
    Private Sub Write_header_File(ByVal fmethods As System.IO.StreamWriter, ByVal ftype As Boolean)
        If ftype = True Then
            fmethods.WriteLine("Public Module " + myfilename_s + "_Module_Main")
        Else
            fmethods.WriteLine("DEFINE CLASS " + myfilename_s + "_COMMON_Main AS Session OLEPUBLIC")
        End If

    End Sub
    ''' <summary>
    ''' Writes the closer that pairs with Write_header_File for the same flag: End Module or
    ''' ENDDEFINE.
    ''' </summary>
    Private Sub Write_End_File(ByVal fmethods As System.IO.StreamWriter, ByVal ftype As Boolean)
        If ftype = True Then
            fmethods.WriteLine("End Module" + vbCrLf)
        Else
            fmethods.WriteLine("ENDDEFINE" + vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Builds one Label from text attributes and stores it at the current label counter. objparent
    ''' is accepted but not read here.
    ''' </summary>
    Private Sub Add_to_label_array(ByVal objparent As String, ByVal sname As String, ByVal scaption As String, ByVal coordx As String, ByVal coordy As String, ByVal swidth As String, ByVal sheight As String, ByVal stabindex As String, ByVal FontName As String, ByVal fontSize As String)
        labels(l) = New Label
        ' An empty coordinate, or one containing a decimal point, is replaced by "1". For example,
        ' "12.5" becomes 1, while "40" is kept.
        If coordx = "" Or coordx.IndexOf(".") >= 0 Then
            coordx = "1"
        End If
        If coordy = "" Or coordy.IndexOf(".") >= 0 Then
            coordy = "1"
        End If
        ' The string coordinates are converted to Integer implicitly when the Point is built.
        labels(l).Location = New Point(coordx, coordy)
        labels(l).Name = sname
        ' With no font given, the label uses Arial at size 8.
        If FontName = "" Then FontName = "Arial"
        If fontSize = "" Then fontSize = "8"
        ' Val reads fontSize with a decimal point whatever the culture, so "8.5" is kept as 8.5.
        labels(l).Font = New Font(FontName, CSng(Val(fontSize)))
        FontName = labels(l).Font.Name
        ' Empty or fractional sizes fall back to 50 by 16.
        If swidth = "" Or swidth.IndexOf(".") >= 0 Then swidth = "50"
        If sheight = "" Or sheight.IndexOf(".") >= 0 Then sheight = "16"
        labels(l).Size = New Size(swidth, sheight)
        ' TabIndex keeps the control's default unless a value is given.
        If stabindex <> "" Then labels(l).TabIndex = stabindex
        labels(l).Text = Chk_Validate(scaption)
        l += 1
    End Sub
    ''' <summary>
    ''' Returns the caption unchanged, so captions are stored exactly as given.
    ''' </summary>
    Private Function Chk_Validate(ByVal scaption As String) As String
        Return scaption

    End Function
    ''' <summary>
    ''' Builds one CheckBox the same way as a label, with the same 50 by 16 size and Arial 8 font
    ''' defaults, and also registers a tooltip. The caption is set only when it is non-empty.
    ''' </summary>
    Private Sub Add_to_check_array(ByVal objparent As String, ByVal sname As String, ByVal scaption As String, ByVal stooltip As String, ByVal coordx As String, ByVal coordy As String, ByVal swidth As String, ByVal sheight As String, ByVal stabindex As String, ByVal FontName As String, ByVal fontSize As String)
        checks(h) = New CheckBox
        If coordx = "" Or coordx.IndexOf(".") >= 0 Then
            coordx = "1"
        End If
        If coordy = "" Or coordy.IndexOf(".") >= 0 Then
            coordy = "1"
        End If
        checks(h).Location = New Point(coordx, coordy)
        checks(h).Name = sname
        If FontName = "" Then FontName = "Arial"
        If fontSize = "" Then fontSize = "8"
        ' CInt rounds the font size to a whole number with banker's rounding, so "8.5" becomes 8
        ' and "9.5" becomes 10.
        checks(h).Font = New Font(FontName, CInt(Val(fontSize)))
        If swidth = "" Or swidth.IndexOf(".") >= 0 Then swidth = "50"
        If sheight = "" Or sheight.IndexOf(".") >= 0 Then sheight = "16"
        checks(h).Size = New Size(swidth, sheight)
        If stabindex <> "" Then checks(h).TabIndex = stabindex
        If scaption <> "" Then checks(h).Text = Chk_Validate(scaption)
        ' An empty tooltip becomes a string of two double-quote characters.
        If stooltip = "" Then stooltip = Chr(34) + Chr(34)
        ' Tooltips containing "this." or "thisform." are replaced by the same two-quote string,
        ' but only the all-lowercase and all-uppercase spellings are matched. The check below does
        ' the same for "x_k_".
        If stooltip.IndexOf("this.") >= 0 Or stooltip.IndexOf("thisform.") >= 0 Or stooltip.IndexOf("THIS.") >= 0 Or stooltip.IndexOf("THISFORM.") >= 0 Then
            stooltip = Chr(34) + Chr(34)
        End If
        If stooltip.IndexOf("x_k_") >= 0 Or stooltip.IndexOf("X_K_") >= 0 Then
            stooltip = Chr(34) + Chr(34)
        End If
        ToolTip1.SetToolTip(checks(h), stooltip)
        h += 1
    End Sub
    ''' <summary>
    ''' Builds one RadioButton with the shared coordinate, size and tooltip rules. It takes no font
    ''' arguments, so the control keeps its default font.
    ''' </summary>
    Private Sub Add_to_radio_array(ByVal objparent As String, ByVal sname As String, ByVal scaption As String, ByVal stooltip As String, ByVal coordx As String, ByVal coordy As String, ByVal swidth As String, ByVal sheight As String, ByVal stabindex As String)
        radios(rd) = New RadioButton
        If coordx = "" Or coordx.IndexOf(".") >= 0 Then
            coordx = "1"
        End If
        If coordy = "" Or coordy.IndexOf(".") >= 0 Then
            coordy = "1"
        End If
        radios(rd).Location = New Point(coordx, coordy)
        radios(rd).Name = sname
        If swidth = "" Or swidth.IndexOf(".") >= 0 Then swidth = "50"
        If sheight = "" Or sheight.IndexOf(".") >= 0 Then sheight = "16"
        radios(rd).Size = New Size(swidth, sheight)
        If stabindex <> "" Then radios(rd).TabIndex = stabindex
        If scaption <> "" Then radios(rd).Text = Chk_Validate(scaption)
        If stooltip = "" Then stooltip = Chr(34) + Chr(34)
        If stooltip.IndexOf("this.") >= 0 Or stooltip.IndexOf("thisform.") >= 0 Or stooltip.IndexOf("THIS.") >= 0 Or stooltip.IndexOf("THISFORM.") >= 0 Then
            stooltip = Chr(34) + Chr(34)
        End If
        If stooltip.IndexOf("x_k_") >= 0 Or stooltip.IndexOf("X_K_") >= 0 Then
            stooltip = Chr(34) + Chr(34)
        End If
        ToolTip1.SetToolTip(radios(rd), stooltip)
        rd += 1

    End Sub
    ''' <summary>
    ''' Builds one GroupBox with an empty caption. Empty or fractional sizes default to 100 by 100.
    ''' </summary>
    Private Sub Add_to_groupbox_Array(ByVal objparent As String, ByVal sname As String, ByVal coordx As String, ByVal coordy As String, ByVal swidth As String, ByVal sheight As String, ByVal stabindex As String)
        grpboxes(gp) = New GroupBox
        If coordx = "" Or coordx.IndexOf(".") >= 0 Then
            coordx = "1"
        End If
        If coordy = "" Or coordy.IndexOf(".") >= 0 Then
            coordy = "1"
        End If
        grpboxes(gp).Location = New Point(coordx, coordy)
        grpboxes(gp).Name = sname
        grpboxes(gp).Text = ""
        If swidth = "" Or swidth.IndexOf(".") >= 0 Then swidth = "100"
        If sheight = "" Or sheight.IndexOf(".") >= 0 Then sheight = "100"
        grpboxes(gp).Size = New Size(swidth, sheight)
        If stabindex <> "" Then grpboxes(gp).TabIndex = stabindex
        gp += 1
    End Sub
    ''' <summary>
    ''' Builds one NumericUpDown. Empty or fractional sizes default to 25 by 16.
    ''' </summary>
    Private Sub Add_to_spinner_Array(ByVal objparent As String, ByVal sname As String, ByVal coordx As String, ByVal coordy As String, ByVal swidth As String, ByVal sheight As String, ByVal stabindex As String)
        spinners(spn) = New NumericUpDown()
        If coordx = "" Or coordx.IndexOf(".") >= 0 Then
            coordx = "1"
        End If
        If coordy = "" Or coordy.IndexOf(".") >= 0 Then
            coordy = "1"
        End If
        spinners(spn).Location = New Point(coordx, coordy)
        spinners(spn).Name = sname
        spinners(spn).Text = ""
        If swidth = "" Or swidth.IndexOf(".") >= 0 Then swidth = "25"
        If sheight = "" Or sheight.IndexOf(".") >= 0 Then sheight = "16"
        spinners(spn).Size = New Size(swidth, sheight)
        If stabindex <> "" Then spinners(spn).TabIndex = stabindex
        spn += 1
    End Sub
    ''' <summary>
    ''' Builds one PictureBox whose image is taken from the path in spath through ImageLocation.
    ''' Empty or fractional sizes default to 50 by 50.
    ''' </summary>
    Private Sub Add_to_picture_Array(ByVal objparent As String, ByVal sname As String, ByVal coordx As String, ByVal coordy As String, ByVal swidth As String, ByVal sheight As String, ByVal stabindex As String, ByVal spath As String)
        Picts(pic) = New PictureBox
        If coordx = "" Or coordx.IndexOf(".") >= 0 Then
            coordx = "1"
        End If
        If coordy = "" Or coordy.IndexOf(".") >= 0 Then
            coordy = "1"
        End If
        Picts(pic).Location = New Point(coordx, coordy)
        Picts(pic).Name = sname
        Picts(pic).ImageLocation = spath
        If swidth = "" Or swidth.IndexOf(".") >= 0 Then swidth = "50"
        If sheight = "" Or sheight.IndexOf(".") >= 0 Then sheight = "50"

        Picts(pic).Size = New Size(swidth, sheight)
        If stabindex <> "" Then Picts(pic).TabIndex = stabindex
        pic += 1
    End Sub
    ''' <summary>
    ''' Builds one Panel with an optional color written as comma-separated numbers.
    ''' </summary>
    Private Sub Add_to_panel_Array(ByVal objparent As String, ByVal sname As String, ByVal coordx As String, ByVal coordy As String, ByVal swidth As String, ByVal sheight As String, ByVal stabindex As String, Optional ByVal BackColor As String = "")
        panels(n) = New Panel()
        If coordx = "" Or coordx.IndexOf(".") >= 0 Then
            coordx = "1"
        End If
        If coordy = "" Or coordy.IndexOf(".") >= 0 Then
            coordy = "1"
        End If
        panels(n).Location = New Point(coordx, coordy)
        panels(n).Name = sname
        ' Only empty sizes get the 200 default here; a value containing a decimal point is passed
        ' on as it stands.
        If swidth = "" Then swidth = "200"
        If sheight = "" Then sheight = "200"
        ' The commas are counted first to decide whether the color text carries an alpha value.
        If BackColor <> "" Then
            Dim ss2 As String = BackColor
            Dim il As Integer = 0
            Do While ss2.IndexOf(",") > -1
                ss2 = ss2.Substring(ss2.IndexOf(",") + 1)
                il += 1
            Loop
            Dim ia As Integer = 255
            ' With three commas the first field is alpha. For example, "128,255,0,0" gives ia 128
            ' and leaves "255,0,0" for red, green and blue.
            If il > 2 Then
                ia = BackColor.Trim().Substring(0, BackColor.IndexOf(","))
                BackColor = BackColor.Trim().Substring(BackColor.IndexOf(",") + 1)
            End If
            ' With only two commas ia stays 255, so the panel color is opaque.
            If il > 0 Then
                ' The remaining text is consumed left to right: red, then green, then blue, each
                ' converted implicitly to Integer.
                Dim ir As Integer = BackColor.Trim().Substring(0, BackColor.IndexOf(","))
                BackColor = BackColor.Trim().Substring(BackColor.IndexOf(",") + 1)
                Dim iv As Integer = BackColor.Trim().Substring(0, BackColor.IndexOf(","))
                BackColor = BackColor.Trim().Substring(BackColor.IndexOf(",") + 1)
                Dim ib As Integer = BackColor.Trim()
                panels(n).BackColor = Color.FromArgb(ia, ir, iv, ib)
            End If
        End If
        panels(n).Size = New Size(swidth, sheight)
        If stabindex <> "" Then panels(n).TabIndex = stabindex
        n += 1
    End Sub
    ''' <summary>
    ''' Builds one DataGridView. Empty or fractional sizes default to 150 by 150.
    ''' </summary>
    Private Sub Add_to_DataGrid_Array(ByVal objparent As String, ByVal sname As String, ByVal coordx As String, ByVal coordy As String, ByVal swidth As String, ByVal sheight As String, ByVal stabindex As String)
        DataGrids(g) = New DataGridView()
        If coordx = "" Or coordx.IndexOf(".") >= 0 Then
            coordx = "1"
        End If
        If coordy = "" Or coordy.IndexOf(".") >= 0 Then
            coordy = "1"
        End If
        DataGrids(g).Location = New Point(coordx, coordy)
        DataGrids(g).Name = sname
        If swidth = "" Or swidth.IndexOf(".") >= 0 Then swidth = "150"
        If sheight = "" Or sheight.IndexOf(".") >= 0 Then sheight = "150"
        DataGrids(g).Size = New Size(swidth, sheight)
        If stabindex <> "" Then DataGrids(g).TabIndex = stabindex
        ' Users cannot delete rows, and the header row height follows its content.
        DataGrids(g).AllowUserToDeleteRows = False
        DataGrids(g).ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        g += 1
    End Sub
    ''' <summary>
    ''' Builds one TextBox with the shared coordinate, font, size and tooltip rules, and starts it
    ''' with empty text.
    ''' </summary>
    Private Sub Add_to_text_array(ByVal objparent As String, ByVal sname As String, ByVal stooltip As String, ByVal coordx As String, ByVal coordy As String, ByVal swidth As String, ByVal sheight As String, ByVal stabindex As String, ByVal senabled As Boolean, ByVal smaxlength As Integer, ByVal smultiline As Boolean, ByVal FontName As String, ByVal fontSize As String)
        texts(x) = New TextBox()
        If coordx = "" Or coordx.IndexOf(".") >= 0 Then
            coordx = "1"
        End If
        If coordy = "" Or coordy.IndexOf(".") >= 0 Then
            coordy = "1"
        End If
        texts(x).Location = New Point(coordx, coordy)
        texts(x).Name = sname
        If FontName = "" Then FontName = "Arial"
        If fontSize = "" Then fontSize = "8"
        texts(x).Font = New Font(FontName, CSng(Val(fontSize)))
        If swidth = "" Or swidth.IndexOf(".") >= 0 Then swidth = "50"
        If sheight = "" Or sheight.IndexOf(".") >= 0 Then sheight = "16"
        texts(x).Size = New Size(swidth, sheight)
        If stabindex <> "" Then texts(x).TabIndex = stabindex
        texts(x).Text = ""
        ' The enabled state, maximum length and multiline setting are taken directly from the
        ' arguments, with no defaults applied.
        texts(x).Enabled = senabled
        texts(x).MaxLength = smaxlength
        texts(x).Multiline = smultiline
        If stooltip = "" Then stooltip = Chr(34) + Chr(34)
        If stooltip.IndexOf("this.") >= 0 Or stooltip.IndexOf("thisform.") >= 0 Or stooltip.IndexOf("THIS.") >= 0 Or stooltip.IndexOf("THISFORM.") >= 0 Then
            stooltip = Chr(34) + Chr(34)
        End If
        If stooltip.IndexOf("x_k_") >= 0 Or stooltip.IndexOf("X_K_") >= 0 Then
            stooltip = Chr(34) + Chr(34)
        End If
        ToolTip1.SetToolTip(texts(x), stooltip)
        x += 1
    End Sub
End Class
