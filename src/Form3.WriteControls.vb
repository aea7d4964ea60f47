' Creates Windows Forms list boxes, combo boxes, buttons and tab controls from string-valued
' layout data, and writes Visual Basic statements that rebuild such controls to a text stream.
' Each Add_to_* method fills the next free slot of a shared control array, falls back to defaults
' for blank or dotted numbers, and then advances that array's counter. Each Write_* method walks
' its array from index 0, stops at the first empty slot, and writes the text its Print_* partner
' builds. A Print_* method emits a constructor, Location, Name, Size, TabIndex, Font and text
' lines, then a Controls.Add call on the parent that getparent finds in Controls_Pages. Arrays
' must therefore be filled contiguously, and TabPageNames must hold its rows before
' Add_to_tabcontrol_array runs.
Partial Public Class Form3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Next free slot in combos; after n calls to Add_to_combo_array, slots 0 to n-1 are filled.
    ''' </summary>
    Private c As Integer
    ''' <summary>
    ''' Next free slot in TabControls, advanced once per Add_to_tabcontrol_array call.
    ''' </summary>
    Private p As Integer
    ''' <summary>
    ''' Next free slot in listboxes, advanced once per Add_to_list_array call.
    ''' </summary>
    Private ls As Integer

    'containering the Tabpages Names, parents and captions
    Private TabPageNames(,) As String
    ''' <summary>
    ''' Builds a ListBox in slot ls from string fields; a blank width or height defaults to 50, and
    ''' a blank font to Arial at size 8.
    ''' </summary>
    Private Sub Add_to_list_array(ByVal objparent As String, _
                              ByVal sname As String, _
                              ByVal stooltip As String, _
                              ByVal coordx As String, _
                              ByVal coordy As String, _
                              ByVal swidth As String, _
                              ByVal sheight As String, _
                              ByVal stabindex As String, _
                              ByVal FontName As String, _
                              ByVal fontSize As String)

        listboxes(ls) = New ListBox
        ' A value containing a dot is not rounded but reset, so coordx "12.5" places the control
        ' at x = 1; other values go through CInt.
        If coordx = "" Or coordx.IndexOf(".") >= 0 Then coordx = "1"
        If coordy = "" Or coordy.IndexOf(".") >= 0 Then coordy = "1"
        listboxes(ls).Location = New Point(CInt(coordx), CInt(coordy))
        listboxes(ls).Name = sname
        If FontName = "" Then FontName = "Arial"
        If fontSize = "" Then fontSize = "8"
        ' Val reads only the leading number, so a fontSize of "9pt" gives 9 and "10.5" gives 10.5.
        listboxes(ls).Font = New Font(FontName, CSng(Val(fontSize)))
        If swidth = "" Or swidth.IndexOf(".") >= 0 Then swidth = "50"
        If sheight = "" Or sheight.IndexOf(".") >= 0 Then sheight = "50"
        listboxes(ls).Size = New Size(CInt(swidth), CInt(sheight))
        If Not stabindex = "" Then listboxes(ls).TabIndex = CInt(stabindex)
        ' The tooltip is kept as source text, not display text: an empty one becomes the
        ' two-character literal "" so that Print_text can splice it straight into a settooltip
        ' call.
        If stooltip = "" Then stooltip = Chr(34) + Chr(34)
        ' IndexOf is case-sensitive, so only all-lower or all-upper forms are caught; "This." in
        ' mixed case passes through unchanged.
        If stooltip.IndexOf("this.") >= 0 _
            Or stooltip.IndexOf("thisform.") >= 0 _
            Or stooltip.IndexOf("THIS.") >= 0 _
            Or stooltip.IndexOf("THISFORM.") >= 0 Then
            stooltip = Chr(34) + Chr(34)
        End If
        If stooltip.IndexOf("x_k_") >= 0 Or stooltip.IndexOf("X_K_") >= 0 Then stooltip = Chr(34) + Chr(34)
        ToolTip1.SetToolTip(listboxes(ls), stooltip)
        ' The counter moves only after every property is set; if a CInt above throws, ls stays put
        ' and the next call reuses the same slot.
        ls += 1
    End Sub
    ''' <summary>
    ''' Same steps as Add_to_list_array, except that a blank height defaults to 16 rather than 50.
    ''' </summary>
    Private Sub Add_to_combo_array(ByVal objparent As String, _
                                  ByVal sname As String, _
                                  ByVal stooltip As String, _
                                  ByVal coordx As String, _
                                  ByVal coordy As String, _
                                  ByVal swidth As String, _
                                  ByVal sheight As String, _
                                  ByVal stabindex As String, _
                                  ByVal FontName As String, _
                                  ByVal fontSize As String)

        combos(c) = New ComboBox
        If coordx = "" Or coordx.IndexOf(".") >= 0 Then coordx = "1"
        If coordy = "" Or coordy.IndexOf(".") >= 0 Then coordy = "1"
        combos(c).Location = New Point(CInt(coordx), CInt(coordy))
        combos(c).Name = sname
        If FontName = "" Then FontName = "Arial"
        If fontSize = "" Then fontSize = "8"
        combos(c).Font = New Font(FontName, CSng(Val(fontSize)))
        If swidth = "" Or swidth.IndexOf(".") >= 0 Then swidth = "50"
        If sheight = "" Or sheight.IndexOf(".") >= 0 Then sheight = "16"
        combos(c).Size = New Size(CInt(swidth), CInt(sheight))
        If Not stabindex = "" Then combos(c).TabIndex = CInt(stabindex)
        If stooltip = "" Then stooltip = Chr(34) + Chr(34)
        If stooltip.IndexOf("this.") >= 0 _
            Or stooltip.IndexOf("thisform.") >= 0 _
            Or stooltip.IndexOf("THIS.") >= 0 _
            Or stooltip.IndexOf("THISFORM.") >= 0 Then
            stooltip = Chr(34) + Chr(34)
        End If
        If stooltip.IndexOf("x_k_") >= 0 Or stooltip.IndexOf("X_K_") >= 0 Then stooltip = Chr(34) + Chr(34)
        ToolTip1.SetToolTip(combos(c), stooltip)
        c = c + 1
    End Sub

    ''' <summary>
    ''' Same steps as the other Add_to_* methods, plus a caption; the button goes into Cmds(d) and d
    ''' then advances by one. A blank size defaults to 50 by 16.
    ''' </summary>
    Private Sub Add_to_cmds_array(ByVal objparent As String, _
                              ByVal sname As String, _
                              ByVal scaption As String, _
                              ByVal stooltip As String, _
                              ByVal coordx As String, _
                              ByVal coordy As String, _
                              ByVal swidth As String, _
                              ByVal sheight As String, _
                              ByVal stabindex As String, _
                              ByVal FontName As String, _
                              ByVal fontSize As String)

        Cmds(d) = New Button
        If coordx = "" Or coordx.IndexOf(".") >= 0 Then coordx = "1"
        If coordy = "" Or coordy.IndexOf(".") >= 0 Then coordy = "1"
        Cmds(d).Location = New Point(CInt(coordx), CInt(coordy))
        Cmds(d).Name = sname
        If FontName = "" Then FontName = "Arial"
        If fontSize = "" Then fontSize = "8"
        Cmds(d).Font = New Font(FontName, CSng(Val(fontSize)))
        ' The caption passes through Chk_Validate before it becomes the button text.
        Cmds(d).Text = Chk_Validate(scaption)
        If swidth = "" Or swidth.IndexOf(".") >= 0 Then swidth = "50"
        If sheight = "" Or sheight.IndexOf(".") >= 0 Then sheight = "16"
        Cmds(d).Size = New Size(CInt(swidth), CInt(sheight))
        If Not stabindex = "" Then Cmds(d).TabIndex = CInt(stabindex)
        If stooltip = "" Then stooltip = Chr(34) + Chr(34)
        If stooltip.IndexOf("this.") >= 0 _
            Or stooltip.IndexOf("thisform.") >= 0 _
            Or stooltip.IndexOf("THIS.") >= 0 _
            Or stooltip.IndexOf("THISFORM.") >= 0 Then
            stooltip = Chr(34) + Chr(34)
        End If
        If stooltip.IndexOf("x_k_") >= 0 Or stooltip.IndexOf("X_K_") >= 0 Then stooltip = Chr(34) + Chr(34)
        ToolTip1.SetToolTip(Cmds(d), stooltip)
        d += 1
    End Sub

    ''' <summary>
    ''' Builds a TabControl, 100 by 200 when the size is blank, and gives it spgcount pages taken
    ''' from TabPageNames.
    ''' </summary>
    Private Sub Add_to_tabcontrol_array(ByVal objparent As String, _
                                 ByVal sname As String, _
                                 ByVal spgcount As Integer, _
                                 ByVal coordx As String, _
                                 ByVal coordy As String, _
                                 ByVal swidth As String, _
                                 ByVal sheight As String, _
                                 ByVal stabindex As String)

        Dim l As Integer
        Dim ii As Integer
        TabControls(p) = New TabControl
        If coordx = "" Or coordx.IndexOf(".") >= 0 Then coordx = "1"
        If coordy = "" Or coordy.IndexOf(".") >= 0 Then coordy = "1"
        TabControls(p).Location = New Point(CInt(coordx), CInt(coordy))
        TabControls(p).Name = sname
        ' This is set while the control has no pages yet.
        TabControls(p).SelectedIndex = 0
        If swidth = "" Or swidth.IndexOf(".") >= 0 Then swidth = "100"
        If sheight = "" Or sheight.IndexOf(".") >= 0 Then sheight = "200"
        TabControls(p).Size = New Size(CInt(swidth), CInt(sheight))
        If Not stabindex = "" Then TabControls(p).TabIndex = CInt(stabindex)
        '********vfp page's names****************************************************

        ' Pass l adds the l-th page of this control, so each page is added once.
        For l = 1 To spgcount
            ' k counts the rows that belong to this control, in table order. For spgcount 2 with
            ' rows (Page1, pf1), (X, other), (Page2, pf1), pass 1 adds "pf1_Page1" and pass 2 adds
            ' "pf1_Page2". If fewer rows match than spgcount, the later passes add nothing, and
            ' matching rows beyond spgcount are ignored.
            Dim k As Integer = 0
            For ii = 0 To TabPageNames.GetUpperBound(0)
                ' A row whose name column is Nothing ends the table, so later rows are never read.
                If TabPageNames(ii, 0) Is Nothing Then Exit For
                ' Both sides are trimmed before a case-sensitive comparison of column 1 with the
                ' control's name.
                If TabPageNames(ii, 1).Trim.Equals(TabControls(p).Name.Trim) Then
                    k += 1
                    ' The page caption joins the parent name and the page name with an underscore.
                    If k = l Then TabControls(p).TabPages.Add(New TabPage(TabPageNames(ii, 1).Trim + "_" + TabPageNames(ii, 0).Trim))
                End If
            Next ii
        Next l
        p += 1
    End Sub
    ''' <summary>
    ''' This loop pattern repeats in every Write_* method: it stops at the first Nothing, so a gap
    ''' hides all later entries, and an empty array writes nothing.
    ''' </summary>
    Private Sub Write_grpboxes(ByVal F As IO.StreamWriter, ByVal grpboxes() As GroupBox)
        Dim n As Integer
        For n = 0 To grpboxes.GetUpperBound(0)
            If grpboxes(n) Is Nothing Then Exit Sub
            F.WriteLine(Print_grpbox(grpboxes(n)))
        Next
    End Sub
    Private Sub Write_spinner(ByVal F As IO.StreamWriter, ByVal spinners() As NumericUpDown)
        Dim n As Integer
        For n = 0 To spinners.GetUpperBound(0)
            If spinners(n) Is Nothing Then Exit Sub
            F.WriteLine(Print_spinner(spinners(n)))
        Next
    End Sub
    Private Sub Write_pictures(ByVal F As IO.StreamWriter, ByVal picts() As PictureBox)
        Dim n As Integer
        For n = 0 To picts.GetUpperBound(0)
            If picts(n) Is Nothing Then Exit Sub
            F.WriteLine(Print_pictures(picts(n)))
        Next
    End Sub
    ''' <summary>
    ''' With FLG True, only panels that hold child controls are written; with False, only empty
    ''' ones. Calling once with each flag writes every panel exactly once.
    ''' </summary>
    Private Sub Write_panels(ByVal F As IO.StreamWriter, ByVal panels() As Panel, ByVal FLG As Boolean)
        Dim n As Integer
        For n = 0 To panels.GetUpperBound(0)
            If panels(n) Is Nothing Then Exit Sub
            If FLG = True Then
                If Not panels(n).Controls.Count = 0 Then F.WriteLine(Print_panel(panels(n)))
            Else
                If panels(n).Controls.Count = 0 Then F.WriteLine(Print_panel(panels(n)))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes only each panel's constructor line. Because ss already ends in vbCrLf and WriteLine
    ''' adds another, a blank line follows each one.
    ''' </summary>
    Private Sub Declare_panels(ByVal F As IO.StreamWriter, ByVal panels() As Panel)
        Dim n As Integer
        Dim ss As String
        ss = ""
        For n = 0 To panels.GetUpperBound(0)
            If panels(n) Is Nothing Then Exit Sub
            ss = panels(n).Name + " = New System.Windows.Forms.panel " + vbCrLf
            F.WriteLine(ss)
        Next
    End Sub
    Private Sub Write_Labels(ByVal F As IO.StreamWriter, ByVal LABELS() As Label)
        Dim n As Integer
        For n = 0 To LABELS.GetUpperBound(0)
            If LABELS(n) Is Nothing Then Exit Sub
            F.WriteLine(Print_label(LABELS(n)))
        Next
    End Sub
    Private Sub Write_checks(ByVal F As IO.StreamWriter, ByVal checks() As CheckBox)
        Dim n As Integer
        For n = 0 To checks.GetUpperBound(0)
            If checks(n) Is Nothing Then Exit Sub
            F.WriteLine(Print_check(checks(n)))
        Next
    End Sub
    Private Sub Write_radios(ByVal F As IO.StreamWriter, ByVal radios() As RadioButton)
        Dim n As Integer
        For n = 0 To radios.GetUpperBound(0)
            If radios(n) Is Nothing Then Exit Sub
            F.WriteLine(Print_radio(radios(n)))
        Next
    End Sub
    Private Sub Write_texts(ByVal F As IO.StreamWriter, ByVal texts() As TextBox)
        Dim n As Integer
        For n = 0 To texts.GetUpperBound(0)
            If texts(n) Is Nothing Then Exit Sub
            F.WriteLine(Print_text(texts(n)))
        Next
    End Sub
    Private Sub Write_listboxes(ByVal F As IO.StreamWriter, ByVal listboxes() As ListBox)
        Dim n As Integer
        For n = 0 To listboxes.GetUpperBound(0)
            If listboxes(n) Is Nothing Then Exit Sub
            F.WriteLine(Print_listboxes(listboxes(n)))
        Next
    End Sub
    Private Sub Write_cmds(ByVal F As IO.StreamWriter, ByVal Cmds() As Button)
        Dim n As Integer
        For n = 0 To Cmds.GetUpperBound(0)
            If Cmds(n) Is Nothing Then Exit Sub
            F.WriteLine(Print_cmd(Cmds(n)))
        Next
    End Sub
    Private Sub Write_TabControls(ByVal F As IO.StreamWriter, ByVal TabControls() As TabControl)
        Dim n As Integer
        For n = 0 To TabControls.GetUpperBound(0)
            If TabControls(n) Is Nothing Then Exit Sub
            F.WriteLine(Print_TabControl(TabControls(n)))
        Next
    End Sub
    Private Sub Write_combos(ByVal F As IO.StreamWriter, ByVal combos() As ComboBox)
        Dim n As Integer
        For n = 0 To combos.GetUpperBound(0)
            If combos(n) Is Nothing Then Exit Sub
            F.WriteLine(Print_combo(combos(n)))
        Next
    End Sub
    Private Sub Write_DataGrids(ByVal F As IO.StreamWriter, ByVal DataGrids() As DataGridView)
        Dim n As Integer
        For n = 0 To DataGrids.GetUpperBound(0)
            If DataGrids(n) Is Nothing Then Exit Sub
            F.WriteLine(Print_DataGrid(DataGrids(n)))
        Next
    End Sub
    ''' <summary>
    ''' Gives the expression that owns a control in generated code. The default is "Me". Every row
    ''' is scanned without stopping, so the last row whose column 0 equals sname decides the result:
    ''' a row ("Text1", ..., "Panel1") gives "Me.Panel1", and a container equal to frm_name gives
    ''' "Me".
    ''' </summary>
    Public Function getparent(ByVal sname As String) As String
        Dim n As Integer
        Dim str As String
        str = ""
        str = "Me"
        For n = 0 To Controls_Pages.GetUpperBound(0)
            If Controls_Pages Is Nothing Then Exit For
            obj = Controls_Pages(n, 0)
            If obj = sname Then
                If Controls_Pages(n, 2) = frm_name Then
                    str = "Me"
                Else
                    str = "Me." + Controls_Pages(n, 2)
                End If
            End If
        Next
        Return str
    End Function
    ''' <summary>
    ''' Emits statements that rebuild a TextBox. The text is always written as an empty literal,
    ''' whatever the box holds.
    ''' </summary>
    Private Function Print_text(ByVal txt As TextBox) As String
        Dim ss, sname, sparent As String
        ss = ""
        sname = txt.Name
        sparent = getparent(sname)
        ss = sname & " = New System.Windows.Forms.textbox " + vbCrLf
        ss = ss & sname & ".Location = New System.Drawing.Point(" & txt.Location.X & ", " & txt.Location.Y & ")" + vbCrLf
        ss = ss & sname & ".Name = " + Chr(34) + sname + Chr(34) + vbCrLf
        ss = ss & sname & ".Text = " + Chr(34) + Chr(34) + vbCrLf
        ss = ss & sname & ".Size = New System.Drawing.Size(" & txt.Width & ", " & txt.Height & ")" + vbCrLf
        ss = ss & sname & ".TabIndex = " & txt.TabIndex & vbCrLf
        ' The font size is formatted with the invariant culture, so 8.25 is written as "8.25"
        ' under every locale.
        ss = ss & sname & ".Font = New Font(" + Chr(34) & txt.Font.Name & Chr(34) & " , " & txt.Font.Size.ToString(System.Globalization.CultureInfo.InvariantCulture) & " )" + vbCrLf
        ' Concatenating a Boolean yields True or False, which is valid Visual Basic.
        ss = ss & sname & ".multiline = " & txt.Multiline & vbCrLf
        ' The tooltip is inserted without adding quotes, because the Add_to_* path stores it as a
        ' literal such as "".
        ss = ss & "me.tooltip1.settooltip(" & sname & ", " + ToolTip1.GetToolTip(txt) + ")" + vbCrLf
        ' With a parent of Me.Panel1, this gives "Me.Panel1.Controls.Add(Me.Text1)".
        ss = ss & sparent & ".Controls.Add(Me." & sname & ")" + vbCrLf
        Return ss
    End Function
    ''' <summary>
    ''' Emits statements for a Label. Non-empty text is written as-is, without added quotes, so it
    ''' reaches the generated code as an expression.
    ''' </summary>
    Private Function Print_label(ByVal lbl As Label) As String
        Dim ss, sname, sparent As String
        ss = ""
        sname = lbl.Name
        sparent = getparent(sname)
        ss = sname & " = New System.Windows.Forms.label " + vbCrLf
        ss = ss & sname & ".Location = New System.Drawing.Point(" & lbl.Location.X & ", " & lbl.Location.Y & ")" + vbCrLf
        ss = ss & sname & ".Name = " + Chr(34) + sname + Chr(34) + vbCrLf
        ss = ss & sname & ".Size = New System.Drawing.Size(" & lbl.Width & ", " & lbl.Height & ")" + vbCrLf
        ss = ss & sname & ".TabIndex = " & lbl.TabIndex & vbCrLf
        ss = ss & sname & ".Font = New Font(" + Chr(34) & lbl.Font.Name & Chr(34) & " , " & lbl.Font.Size.ToString(System.Globalization.CultureInfo.InvariantCulture) & " )" + vbCrLf
        If lbl.Text = "" Then
            ' An empty caption becomes the literal ""; the lower-case "text" does not matter,
            ' since Visual Basic ignores case in member names.
            ss = ss & sname & ".text = " + Chr(34) + Chr(34) + vbCrLf
        Else
            ss = ss & sname & ".Text = " + lbl.Text + vbCrLf
        End If
        ss = ss & sparent + ".Controls.Add(Me." & sname & ")" + vbCrLf
        Return ss
    End Function
    ''' <summary>
    ''' Same line order as Print_label; the check box caption is likewise written unquoted unless it
    ''' is empty.
    ''' </summary>
    Private Function Print_check(ByVal chk As CheckBox) As String
        Dim ss, sname, sparent As String
        Dim caption As String
        ss = ""
        sname = chk.Name
        sparent = getparent(sname)
        ss = sname & " = New System.Windows.Forms.checkbox " + vbCrLf
        ss = ss & sname & ".Location = New System.Drawing.Point(" & chk.Location.X & ", " & chk.Location.Y & ")" + vbCrLf
        ss = ss & sname & ".Name = " + Chr(34) + sname + Chr(34) + vbCrLf
        ss = ss & sname & ".Size = New System.Drawing.Size(" & chk.Width & ", " & chk.Height & ")" + vbCrLf
        ss = ss & sname & ".TabIndex = " & chk.TabIndex & vbCrLf
        ss = ss & sname & ".Font = New Font(" + Chr(34) & chk.Font.Name & Chr(34) & " , " & chk.Font.Size.ToString(System.Globalization.CultureInfo.InvariantCulture) & " )" + vbCrLf
        caption = ""
        caption = chk.Text
        ' An empty caption is replaced by the two-character literal so that the generated
        ' assignment still has a right-hand side.
        If caption = "" Then caption = Chr(34) & Chr(34)
        ss = ss & sname & ".Text = " + caption + vbCrLf
        ss = ss & sparent + ".Controls.Add(Me." & sname & ")" + vbCrLf
        Return ss
    End Function
    ''' <summary>
    ''' Mirrors Print_check for radio buttons, with the same rule for empty captions.
    ''' </summary>
    Private Function Print_radio(ByVal rdb As RadioButton) As String
        Dim ss, sname, sparent As String
        Dim caption As String
        ss = ""
        sname = rdb.Name
        sparent = getparent(sname)
        ss = sname & " = New System.Windows.Forms.radiobutton " + vbCrLf
        ss = ss & sname & ".Location = New System.Drawing.Point(" & rdb.Location.X & ", " & rdb.Location.Y & ")" + vbCrLf
        ss = ss & sname & ".Name = " + Chr(34) + sname + Chr(34) + vbCrLf
        ss = ss & sname & ".Size = New System.Drawing.Size(" & rdb.Width & ", " & rdb.Height & ")" + vbCrLf
        ss = ss & sname & ".TabIndex = " & rdb.TabIndex & vbCrLf
        ss = ss & sname & ".Font = New Font(" + Chr(34) & rdb.Font.Name & Chr(34) & " , " & rdb.Font.Size.ToString(System.Globalization.CultureInfo.InvariantCulture) & " )" + vbCrLf
        caption = ""
        caption = rdb.Text
        If caption = "" Then caption = Chr(34) & Chr(34)
        ss = ss & sname & ".Text = " + caption + vbCrLf
        ss = ss & sparent + ".Controls.Add(Me." & sname & ")" + vbCrLf
        Return ss
    End Function
End Class
