' Generates Windows Forms designer-style VB source text for controls on this form. Each Print_
' function reads one live control and returns statements that create it, set its name, location,
' size, tab index and a few type-specific properties, and add it to the container returned by
' getparent. The write_declaration_ subroutines write the matching "Friend WithEvents" field lines
' straight to a StreamWriter, one per array entry. The shared TabPageNames table feeds both
' Print_TabControl and write_declaration_TabControls. Both build each page's field name the same
' way (owner name, underscore, page name), so the declared fields and the initialisation
' statements refer to the same names.
Partial Public Class Form3
    Inherits System.Windows.Forms.Form

    'functions for printing the tabcontrols/tabpages
    Private Function Print_TabControl(ByVal Pageframe As TabControl) As String
        ' Returns the statements for the TabControl itself, followed by one TabPage block for each
        ' matching TabPageNames row. SelectedIndex is always emitted as 0, so the generated form
        ' opens on its first page whatever page is selected here.
        Dim i As Integer
        Dim form_str As String = ""
        Dim mName As String
        Dim parent As String
        Dim tname As String
        Dim tcap As String

        mName = Pageframe.Name
        ' getparent is given the control's name, and its result is written verbatim as the
        ' container in the Controls.Add line, so it must be a valid expression in the generated
        ' code.
        parent = getparent(mName)

        ' Each statement ends in Chr(13) & Chr(10), a CR LF pair, so the returned string can be
        ' written out as whole lines.
        form_str = mName & " = New System.Windows.Forms.TabControl " & Chr(13) & Chr(10)
        form_str = form_str & mName & ".Name = """ & mName & """" & Chr(13) & Chr(10)
        form_str = form_str & mName & ".TabIndex = " & Pageframe.TabIndex & Chr(13) & Chr(10)
        form_str = form_str & mName & ".Size = New System.Drawing.Size(" & Pageframe.Width & ", " & Pageframe.Height & ")" & Chr(13) & Chr(10)
        form_str = form_str & mName & ".Location = New System.Drawing.Point(" & Pageframe.Location.X & ", " & Pageframe.Location.Y & ")" & Chr(13) & Chr(10)
        form_str = form_str & mName & ".SelectedIndex = 0" + Chr(13) + Chr(10)
        form_str = form_str + parent & ".controls.Add(Me." & mName & ")" + Chr(13) + Chr(10)

        ' TabPageNames rows hold the page name in column 0, the owning TabControl's name in column
        ' 1 and the caption in column 2. The scan stops at the first row whose column 0 is
        ' Nothing, so any rows after that gap are never read.
        For i = 0 To TabPageNames.GetUpperBound(0)
            If TabPageNames(i, 0) Is Nothing Then
                Exit For
            End If
            ' Both names are trimmed before comparing, so padded entries still match.
            ' String.Equals compares case-sensitively, so the owner name must match the control's
            ' name exactly in case.
            If TabPageNames(i, 1).Trim.Equals(mName.Trim) Then
                ' The page field name joins owner and page. For example, owner "TabControl1" and
                ' page "Page2" give "TabControl1_Page2", the same name
                ' write_declaration_TabControls declares.
                tname = TabPageNames(i, 1).Trim + "_" + TabPageNames(i, 0).Trim

                form_str = form_str + "Me." + tname + "= New System.Windows.Forms.TabPage" + Chr(13) + Chr(10)

                ' Pages are added to the TabControl in table order, which fixes their tab order in
                ' the generated form.
                form_str = form_str + "Me." & mName & ".controls.Add(Me." & tname & ")" + Chr(13) + Chr(10)
                tcap = TabPageNames(i, 2)
                ' An empty caption becomes the two-character literal "" so the generated
                ' assignment still has a right-hand side. A non-empty caption is inserted exactly
                ' as stored, so it must already be a valid VB string expression.
                If tcap = "" Then
                    tcap = """"""
                End If
                form_str = form_str + "Me." & tname & ".text = " & tcap & Chr(13) + Chr(10)
            End If
        Next

        Return form_str
    End Function


    'functions for printing the listboxes
    Private Function Print_listboxes(ByVal lst As System.Windows.Forms.ListBox) As String
        ' Builds the ListBox creation block. FormattingEnabled is always emitted as True rather
        ' than read from the control.
        Dim sname As String
        Dim captname As String
        Dim parent As String
        Dim form_str As String = ""

        sname = lst.Name
        parent = getparent(sname)

        form_str = sname & " = New System.Windows.Forms.listbox " & Chr(13) & Chr(10)
        form_str = form_str & sname & ".Location = New System.Drawing.Point(" & lst.Location.X & ", " & lst.Location.Y & ")" & Chr(13) & Chr(10)
        form_str = form_str & sname & ".Name = """ & sname & """" & Chr(13) & Chr(10)
        form_str = form_str & sname & ".FormattingEnabled = True" & Chr(13) & Chr(10)
        form_str = form_str & sname & ".Size = New System.Drawing.Size(" & lst.Width & ", " & lst.Height & ")" & Chr(13) & Chr(10)
        form_str = form_str & sname & ".TabIndex = " & lst.TabIndex & Chr(13) & Chr(10)
        ' GetToolTip gives an empty string when no tooltip is set for the control. That case
        ' becomes "" so the generated SetToolTip call keeps its second argument, while any other
        ' text is inserted as stored, without added quotes.
        captname = ToolTip1.GetToolTip(lst)
        If captname = "" Then
            captname = """"""
        End If
        form_str = form_str & "me.tooltip1.settooltip(" & sname & ", " & captname & ")" & Chr(13) & Chr(10)
        form_str = form_str & parent & ".Controls.Add(Me." & sname & ")" & Chr(13) & Chr(10)

        Return form_str
    End Function

    'functions for printing the combos
    Private Function Print_combo(ByVal cmb As System.Windows.Forms.ComboBox) As String
        ' Same shape as Print_listboxes, plus a fixed Popup FlatStyle and the control's current
        ' font name and size.
        Dim cname As String
        Dim captname As String
        Dim parent As String
        Dim form_str As String = ""

        cname = cmb.Name
        parent = getparent(cname)

        form_str = cname & " = New System.Windows.Forms.combobox " & Chr(13) & Chr(10)
        form_str = form_str & cname & ".Location = New System.Drawing.Point(" & cmb.Location.X & ", " & cmb.Location.Y & ")" & Chr(13) & Chr(10)
        form_str = form_str & cname & ".Name = """ & cname & """" & Chr(13) & Chr(10)
        form_str = form_str & cname & ".FormattingEnabled = True" & Chr(13) & Chr(10)
        ' FlatStyle is always written as Popup, whatever style the combo box has here.
        form_str = form_str & cname & ".FlatStyle = System.Windows.Forms.FlatStyle.Popup" + Chr(13) + Chr(10)
        form_str = form_str & cname & ".Size = New System.Drawing.Size(" & cmb.Width & ", " & cmb.Height & ")" & Chr(13) & Chr(10)
        form_str = form_str & cname & ".TabIndex = " & cmb.TabIndex & Chr(13) & Chr(10)
        ' The unqualified Font in the generated line resolves only if the generated file imports
        ' System.Drawing. The font name is quoted and the size is written with a decimal point,
        ' whatever the culture.
        form_str = form_str & cname & ".Font = New Font(""" + cmb.Font.Name + """ , " & cmb.Font.Size.ToString(System.Globalization.CultureInfo.InvariantCulture) & " )" + Chr(13) + Chr(10)
        captname = ToolTip1.GetToolTip(cmb)
        If captname = "" Then
            captname = """"""
        End If
        form_str = form_str & "me.tooltip1.settooltip(" & cname & ", " & captname & ")" & Chr(13) & Chr(10)
        form_str = form_str & parent & ".Controls.Add(Me." & cname & ")" & Chr(13) & Chr(10)

        Return form_str
    End Function

    'functions for printing the cmds
    Private Function Print_cmd(ByVal cmd As System.Windows.Forms.Button) As String
        ' Builds the Button block, including text, font and tooltip. UseVisualStyleBackColor is
        ' always emitted as True.
        Dim cname As String
        Dim captname As String
        Dim parent As String
        Dim form_str As String = ""
        cname = cmd.Name
        parent = getparent(cname)


        form_str = cname & " = New System.Windows.Forms.button " & Chr(13) & Chr(10)
        form_str = form_str & cname & ".Location = New System.Drawing.Point(" & cmd.Location.X & ", " & cmd.Location.Y & ")" & Chr(13) & Chr(10)
        form_str = form_str & cname & ".Name = """ & cname & """" & Chr(13) & Chr(10)
        ' Only empty button text is turned into an explicit "" literal. Non-empty Text is placed
        ' after ".text = " as it stands, the same convention used for tooltips and tab captions.
        If cmd.Text = "" Then
            form_str = form_str + cname + ".text = " + """""" + Chr(13) + Chr(10)
        Else
            form_str = form_str & cname & ".text = " & cmd.Text & Chr(13) & Chr(10)
        End If
        form_str = form_str & cname & ".UseVisualStyleBackColor = True" & Chr(13) & Chr(10)
        form_str = form_str & cname & ".Size = New System.Drawing.Size(" & cmd.Width & ", " & cmd.Height & ")" & Chr(13) & Chr(10)
        form_str = form_str & cname & ".TabIndex = " & cmd.TabIndex & Chr(13) & Chr(10)
        form_str = form_str & cname & ".Font = New Font(""" + cmd.Font.Name + """ , " & cmd.Font.Size.ToString(System.Globalization.CultureInfo.InvariantCulture) & " )" + Chr(13) + Chr(10)

        captname = ToolTip1.GetToolTip(cmd)
        If captname = "" Then
            captname = """"""
        End If
        form_str = form_str + "Me.tooltip1.settooltip(" & cname & ", " & captname & ")" & Chr(13) & Chr(10)

        form_str = form_str & parent & ".Controls.Add(Me." & cname & ")" & Chr(13) & Chr(10)

        Return form_str
    End Function


    'functions for printing the datagrid
    Private Function Print_DataGrid(ByVal datag As System.Windows.Forms.DataGridView) As String
        ' Emits only placement, name, tab index and two fixed grid settings: row deletion disabled
        ' and auto-sized column header height. Columns and data are not written.
        Dim cname As String
        Dim parent As String
        Dim form_str As String = ""

        cname = datag.Name
        parent = getparent(cname)

        form_str = cname & " = New System.Windows.Forms.DataGridView " & Chr(13) & Chr(10)
        form_str = form_str & cname & ".Location = New System.Drawing.Point(" & datag.Location.X & ", " & datag.Location.Y & ")" & Chr(13) & Chr(10)
        form_str = form_str & cname & ".Name = """ & cname & """" & Chr(13) & Chr(10)
        form_str = form_str & cname & ".AllowUserToDeleteRows = False" & Chr(13) & Chr(10)
        form_str = form_str & cname & ".ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize" + Chr(13) + Chr(10)
        form_str = form_str & cname & ".Size = New System.Drawing.Size(" & datag.Width & ", " & datag.Height & ")" + Chr(13) + Chr(10)
        form_str = form_str & cname & ".TabIndex = " & datag.TabIndex & Chr(13) & Chr(10)
        form_str = form_str & parent & ".Controls.Add(Me." & cname & ")" & Chr(13) & Chr(10)

        Return form_str
    End Function

    'functions for printing the panels
    Private Function Print_panel(ByVal opanel As System.Windows.Forms.Panel) As String
        ' Writes the panel's geometry, name and tab index, plus a fixed border style and its
        ' current back colour.
        Dim cname As String
        Dim parent As String
        Dim form_str As String = ""

        cname = opanel.Name
        parent = getparent(cname)

        form_str = form_str & cname & ".Location = New System.Drawing.Point(" & opanel.Location.X & ", " & opanel.Location.Y & ")" & Chr(13) & Chr(10)
        form_str = form_str & cname & ".Name = """ & cname & """" & Chr(13) & Chr(10)
        form_str = form_str & cname & ".Size = New System.Drawing.Size(" & opanel.Width & ", " & opanel.Height & ")" & Chr(13) & Chr(10)
        form_str = form_str & cname & ".TabIndex = " & opanel.TabIndex & Chr(13) & Chr(10)
        ' BorderStyle is always Fixed3D in the output, regardless of the panel's own setting.
        form_str = form_str & cname & ".BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D" & Chr(13) & Chr(10)
        ' Only the R, G and B bytes are written, so the three-argument FromArgb yields an opaque
        ' colour with alpha dropped. For example, a back colour of 240,240,240 becomes
        ' FromArgb(240,240,240).
        form_str = form_str & cname & ".BackColor = System.Drawing.Color.FromArgb(" & opanel.BackColor.R & "," & opanel.BackColor.G & "," & opanel.BackColor.B & ")" & Chr(13) & Chr(10)
        form_str = form_str & parent & ".Controls.Add(Me." & cname & ")" & Chr(13) & Chr(10)

        Return form_str
    End Function

    'functions for printing the groupboxes
    Private Function Print_grpbox(ByVal ogrp As System.Windows.Forms.GroupBox) As String
        Dim cname As String
        Dim parent As String
        Dim form_str As String = ""

        cname = ogrp.Name
        parent = getparent(cname)

        form_str = cname & " = New System.Windows.Forms.groupbox " & Chr(13) & Chr(10)
        form_str = form_str & cname & ".Location = New System.Drawing.Point(" & ogrp.Location.X & ", " & ogrp.Location.Y & ")" & Chr(13) & Chr(10)
        form_str = form_str & cname & ".Name = """ & cname & """" & Chr(13) & Chr(10)
        form_str = form_str & cname & ".Size = New System.Drawing.Size(" & ogrp.Width & ", " & ogrp.Height & ")" & Chr(13) & Chr(10)
        form_str = form_str & cname & ".TabIndex = " & ogrp.TabIndex & Chr(13) & Chr(10)
        ' TabStop is written as False no matter what the live group box holds.
        form_str = form_str & cname & ".TabStop = False" & Chr(13) & Chr(10)
        form_str = form_str & cname & ".text = """"" & Chr(13) & Chr(10)    'passes the empty string to the text property do not remove
        form_str = form_str & parent & ".Controls.Add(Me." & cname & ")" & Chr(13) & Chr(10)

        Return form_str
    End Function

    'functions for printing the spinners
    Private Function Print_spinner(ByVal ospn As System.Windows.Forms.NumericUpDown) As String
        Dim cname As String
        Dim parent As String
        Dim form_str As String = ""

        cname = ospn.Name
        parent = getparent(cname)

        ' Only geometry, name and tab index are written, so Minimum, Maximum and Value take the
        ' NumericUpDown defaults in the generated form.
        form_str = cname & " = New System.Windows.Forms.NumericUpDown " & Chr(13) & Chr(10)
        form_str = form_str & cname & ".Location = New System.Drawing.Point(" & ospn.Location.X & ", " & ospn.Location.Y & ")" & Chr(13) & Chr(10)
        form_str = form_str & cname & ".Name = """ & cname & """" & Chr(13) & Chr(10)
        form_str = form_str & cname & ".Size = New System.Drawing.Size(" & ospn.Width & ", " & ospn.Height & ")" & Chr(13) & Chr(10)
        form_str = form_str & cname & ".TabIndex = " & ospn.TabIndex & Chr(13) & Chr(10)
        form_str = form_str & parent & ".Controls.Add(Me." & cname & ")" & Chr(13) & Chr(10)

        Return form_str
    End Function


    'functions for printing the pictures
    Private Function Print_pictures(ByVal opict As System.Windows.Forms.PictureBox) As String
        Dim cname As String
        Dim parent As String
        Dim form_str As String = ""


        cname = opict.Name
        parent = getparent(cname)

        form_str = cname & " = New System.Windows.Forms.picturebox " & Chr(13) & Chr(10)
        form_str = form_str & cname & ".Location = New System.Drawing.Point(" & opict.Location.X & ", " & opict.Location.Y & ")" & Chr(13) & Chr(10)
        form_str = form_str & cname & ".Name = """ & cname & """" & Chr(13) & Chr(10)
        form_str = form_str & cname & ".Size = New System.Drawing.Size(" & opict.Width & ", " & opict.Height & ")" & Chr(13) & Chr(10)
        form_str = form_str & cname & ".TabIndex = " & opict.TabIndex & Chr(13) & Chr(10)
        ' TabStop is written as False regardless of the picture box's own setting.
        form_str = form_str & cname & ".TabStop = False" & Chr(13) & Chr(10)
        ' ImageLocation is wrapped in quotes. When it is Nothing, the & operator treats it as an
        ' empty string, giving "".
        form_str = form_str & cname & ".Imagelocation = """ & opict.ImageLocation & """" & Chr(13) & Chr(10)
        form_str = form_str & parent & ".Controls.Add(Me." & cname & ")" & Chr(13) & Chr(10)

        Return form_str
    End Function

    'Function for writing the declaration of the controls
    Private Sub write_declaration_labels(ByVal F As System.IO.StreamWriter, ByVal LABELS() As Label)

        ' Writes one field declaration per label, in array order. The loop ends at the first
        ' Nothing entry, so the array must be filled from index 0 without gaps. An array with
        ' upper bound -1 writes nothing.
        Dim i As Integer
        For i = 0 To LABELS.GetUpperBound(0)
            If LABELS(i) Is Nothing Then
                Exit For
            End If
            ' VB type names are case-insensitive, so the lowercase System.Windows.Forms.label in
            ' the written line still resolves to Label.
            F.WriteLine("Friend WithEvents " & (LABELS(i)).Name & " As System.Windows.Forms.label")
        Next
    End Sub
    Private Sub write_declaration_texts(ByVal F As System.IO.StreamWriter, ByVal texts() As TextBox)

        Dim i As Integer
        ' Like the label writer, stops at the first Nothing slot, so text boxes placed after a gap
        ' get no field.
        For i = 0 To texts.GetUpperBound(0)
            If texts(i) Is Nothing Then
                Exit For
            End If
            F.WriteLine("Friend WithEvents " & (texts(i)).Name & " As System.Windows.Forms.textbox")
        Next
    End Sub

    Private Sub write_declaration_listboxes(ByVal F As System.IO.StreamWriter, ByVal listboxes() As ListBox)

        Dim i As Integer
        ' Declarations go straight to F, while Print_listboxes returns its statements as a string,
        ' so the caller decides where each piece lands in the output file.
        For i = 0 To listboxes.GetUpperBound(0)
            If listboxes(i) Is Nothing Then
                Exit For
            End If
            F.WriteLine("Friend WithEvents " & (listboxes(i)).Name & " As System.Windows.Forms.listbox")
        Next
    End Sub

    Private Sub write_declaration_combos(ByVal F As System.IO.StreamWriter, ByVal combos() As ComboBox)

        Dim i As Integer
        For i = 0 To combos.GetUpperBound(0)
            If combos(i) Is Nothing Then
                Exit For
            End If
            F.WriteLine("Friend WithEvents " & (combos(i)).Name & " As System.Windows.Forms.Combobox")
        Next
    End Sub

    Private Sub write_declaration_cmds(ByVal F As System.IO.StreamWriter, ByVal cmds() As Button)

        Dim i As Integer
        ' Field names come from each control's Name unchanged, so they must match the names used
        ' in the Print_ statements for the generated code to compile.
        For i = 0 To cmds.GetUpperBound(0)
            If cmds(i) Is Nothing Then
                Exit For
            End If
            F.WriteLine("Friend WithEvents " & (cmds(i)).Name & " As System.Windows.Forms.Button")
        Next
    End Sub

    Private Sub write_declaration_checks(ByVal F As System.IO.StreamWriter, ByVal checks() As CheckBox)

        Dim i As Integer
        For i = 0 To checks.GetUpperBound(0)
            If checks(i) Is Nothing Then
                Exit For
            End If
            F.WriteLine("Friend WithEvents " & (checks(i)).Name & " As System.Windows.Forms.CheckBox")
        Next
    End Sub

    Private Sub write_declaration_radios(ByVal F As System.IO.StreamWriter, ByVal radios() As RadioButton)

        Dim i As Integer
        For i = 0 To radios.GetUpperBound(0)
            If radios(i) Is Nothing Then
                Exit For
            End If
            F.WriteLine("Friend WithEvents " & (radios(i)).Name & " As System.Windows.Forms.RadioButton")
        Next
    End Sub

    Private Sub write_declaration_Datagrids(ByVal F As System.IO.StreamWriter, ByVal Datagrids() As DataGridView)

        Dim i As Integer
        ' Writes one DataGridView field per array entry up to the first Nothing, in the same way
        ' as the other declaration writers.
        For i = 0 To Datagrids.GetUpperBound(0)
            If Datagrids(i) Is Nothing Then
                Exit For
            End If
            F.WriteLine("Friend WithEvents " & (Datagrids(i)).Name & " As System.Windows.Forms.DataGridView")
        Next
    End Sub

    Private Sub write_declaration_panels(ByVal F As System.IO.StreamWriter, ByVal panels() As Panel)

        Dim i As Integer
        ' Declares each panel as a WithEvents field. Print_panel's output refers to the same name
        ' through Me.
        For i = 0 To panels.GetUpperBound(0)
            If panels(i) Is Nothing Then
                Exit For
            End If
            F.WriteLine("Friend WithEvents " & (panels(i)).Name & " As System.Windows.Forms.panel")
        Next
    End Sub

    Private Sub write_declaration_grpboxes(ByVal F As System.IO.StreamWriter, ByVal grpboxes() As GroupBox)

        Dim i As Integer
        For i = 0 To grpboxes.GetUpperBound(0)
            If grpboxes(i) Is Nothing Then
                Exit For
            End If
            F.WriteLine("Friend WithEvents " & (grpboxes(i)).Name & " As System.Windows.Forms.groupbox")
        Next
    End Sub

    Private Sub write_declaration_spinners(ByVal F As System.IO.StreamWriter, ByVal spinners() As NumericUpDown)

        Dim i As Integer
        ' Writes NumericUpDown field declarations, stopping at the first empty slot.
        For i = 0 To spinners.GetUpperBound(0)
            If spinners(i) Is Nothing Then
                Exit For
            End If
            F.WriteLine("Friend WithEvents " & (spinners(i)).Name & " As System.Windows.Forms.NumericUpDown")
        Next
    End Sub

    Private Sub write_declaration_pictures(ByVal F As System.IO.StreamWriter, ByVal picts() As PictureBox)

        Dim i As Integer
        ' Writes PictureBox field declarations in array order until the first Nothing entry.
        For i = 0 To picts.GetUpperBound(0)
            If picts(i) Is Nothing Then
                Exit For
            End If
            F.WriteLine("Friend WithEvents " & (picts(i)).Name & " As System.Windows.Forms.picturebox")
        Next
    End Sub

    Private Sub write_declaration_TabControls(ByVal F As System.IO.StreamWriter, ByVal TabControls() As System.Windows.Forms.TabControl)

        Dim i, j As Integer
        Dim tname As String

        ' Each TabControl declaration is immediately followed by the declarations of its own
        ' pages, so fields are grouped by owner in the written file.
        For i = 0 To TabControls.GetUpperBound(0)
            If TabControls(i) Is Nothing Then Exit For
            F.WriteLine("Friend WithEvents " & (TabControls(i)).Name & " As System.Windows.Forms.TabControl")

            'Declaration of the TabPages
            For j = 0 To TabPageNames.GetUpperBound(0)
                If TabPageNames(j, 0) Is Nothing Then
                    Exit For
                End If
                If TabPageNames(j, 1).Trim.Equals(TabControls(i).Name.Trim) Then
                    ' Built exactly as in Print_TabControl, so the declared TabPage fields are the
                    ' ones those generated statements assign and add.
                    tname = TabPageNames(j, 1).Trim + "_" + TabPageNames(j, 0).Trim
                    F.WriteLine("Friend WithEvents " & tname & " As System.Windows.Forms.TabPage")
                End If
            Next
        Next

    End Sub

End Class
