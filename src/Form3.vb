Imports System.IO
Imports System.Data.OleDb

Partial Public Class Form3
    Inherits System.Windows.Forms.Form

    Dim d As Integer
    Dim cc As Integer

    ' in Controls_Pages array position:
    '   0=object name
    '   1=base class (ie., Label, Combo, TextBox, etc...)
    '   2=parent
    '   3=properties
    '   4=methods
    '   5=class

    Dim frm_name As String
    Dim frm_caption As String
    Dim frm_width As String
    Dim frm_height As String
    Dim frm_backcolor As String

    Dim Controls_Pages(,) As String
    Dim dreader As OleDbDataReader
    Dim VBfile_Module As StreamWriter
    Dim Foxfile_ClassDLL As StreamWriter

    Dim myfilename As String
    Dim obj As String
    Dim vbfilename As String
    Dim myfilename_s As String
    Dim smultiline As Boolean
    Dim pathds As String
    Dim Arr_undefined_texts(,) As String
    Dim iwrg As Integer

    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar

    ''' <summary>
    ''' succeeded turns False only when the screen table cannot be opened; the No answer and the
    ''' missing-.sct exit both leave it True.
    ''' </summary>
    Private Sub Convert(ByRef succeeded As Boolean)

        succeeded = True
        ProgressBar1.Visible = True
        ProgressBar1.Value = 10

        myfilename = TextBox1.Text.Trim

        reset_values()

        Dim myPosition As Integer = 0
        Dim myPosition2 As Integer = 0
        Dim mydirectory As String
        myPosition = myfilename.ToLower.IndexOf(".scx")
        myPosition2 = myfilename.LastIndexOf(Path.DirectorySeparatorChar)

        mydirectory = myfilename.Substring(0, myPosition2).Trim
        ' Keeps the text between the last directory separator and ".scx": for
        ' "C:\screens\cust-edit.scx" that is 10 and 20, giving "cust-edit" (length 20 - 10 - 1 = 9).
        ' The path must contain both, or Substring throws.
        myfilename = myfilename.Substring(myPosition2 + 1, myPosition - myPosition2 - 1).Trim
        vbfilename = pathds & "\" & myfilename & ".vb"
        ' "cust-edit" becomes "cust_edit", since a hyphen cannot appear in a Visual Basic name.
        myfilename_s = myfilename.Replace("-", "_")

        Dim strSQL As String
        Dim str1 As String = ""


        Try
            Dim sr As New StreamReader(New FileStream(vbfilename, FileMode.Open, FileAccess.Read, FileShare.Read))
            str1 = sr.ReadToEnd
            sr.Close()
        Catch ex As Exception
            ' msgbox but proceed with conversion
        End Try

        ' Only a non-empty earlier output counts as converted; a missing or unreadable file gives
        ' an empty str1 and no prompt.
        If Not str1 = "" Then
            Dim msg As Integer = 0
            msg = MsgBox("This screen " & myfilename & ".scx" & " is already converted.Do you want to overwrite it?", MsgBoxStyle.YesNo, "Attention")
            If msg = vbYes Then
            Else
                ProgressBar1.Visible = False
                ProgressBar1.Value = 0
                Exit Sub
            End If

        End If

        'set filedes as sct
        Dim filedes As String
        filedes = TextBox1.Text.Trim
        filedes = Path.ChangeExtension(filedes, ".sct")

        ' The file is opened and closed only to prove the .sct exists.
        Try
            Dim sr As New StreamReader(New FileStream(filedes, FileMode.Open, FileAccess.Read, FileShare.Read))
            sr.Close()
        Catch ex As Exception
            MsgBox("The file " & myfilename & ".sct of the selected screen does not exist!", MsgBoxStyle.Critical, "Warning")
            ProgressBar1.Visible = False
            ProgressBar1.Value = 0
            Exit Sub
        End Try

        ' FileMode.Create empties any earlier output, so this must stay after the overwrite prompt
        ' and the .sct check; opening it sooner would wipe the old file even when the user answers
        ' No or the .sct is missing.
        Dim ofile As New StreamWriter(New FileStream(vbfilename, FileMode.Create, FileAccess.Write))
        Dim msgError As String


        Dim scon As String
        ' set connection string
        scon = "provider=vfpoledb.1;;" & _
                            "Data source= " & mydirectory

        'open screen file which contains the fist properties of the screen itself
        strSQL = "select * from " & myfilename & ".scx"

        Dim ocommand As New OleDbCommand

        'set connection options


        Try
            ocommand.Connection = New OleDbConnection(scon)
            ocommand.CommandText = strSQL
            ocommand.Connection.Open()
            Dim odataadapter As New OleDbDataAdapter
            odataadapter.SelectCommand = ocommand
            Dim mydataset As New DataSet
            odataadapter.Fill(mydataset)
            dreader = ocommand.ExecuteReader()

        Catch ex As Exception
            Try
                ocommand.Connection.Close()
            Catch close_ex As Exception
            End Try

            Try
                dreader.Close()
            Catch close_ex As Exception
            End Try

            msgError = ""

            Dim msm As String
            Dim ims As Integer
            msm = ex.Message.Trim
            ' A message that mentions the provider name is treated as a missing provider.
            ims = msm.LastIndexOf("vfpoledb")

            If ims >= 0 Then
                msgError = "You should install the Visual FoxPro ODBC Driver to complete this operation"
                MessageBox.Show(msgError, "Warning", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                msgError = msm & vbCr & "Screen file could not be opened!."
                MessageBox.Show(msgError, "Message", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

            succeeded = False
            ofile.Close()
            Exit Sub

        End Try

        prep_files()


        ProgressBar1.Value = 20

        'read records of scx file

        Do While (dreader.Read())

            ' parsing of WC.scx files
            ' OBJNAME
            '   Form -- has properties but not methods
            '   object.Subclass -- (example from Form OBJNAME: oPRSUserForm.Page1)
            '   object.Subclass.SubSubClass -- etc. for deeper embedding
            ' Class
            ' Baseclass -- tells you the class of object you've defined (class from Class)
            ' Parent is year.Ctrlpage.month.Page4 -- full path to get to the object
            ' Methods is all the code
            ' Properties is all the code lines and names (binary chars 00 and 01 are present) that you can set the value

            Dim pmethods As String
            Dim pprops As String
            Dim pclass As String
            Dim pbaseclass As String
            Dim pparent As String

            pmethods = dreader.Item("Methods")
            pclass = dreader.Item("Class")
            pbaseclass = dreader.Item("Baseclass")
            pparent = dreader.Item("Parent")
            pprops = dreader.Item("Properties")
            obj = dreader.Item("Objname")
            obj = obj.ToLower

            pparent = pparent.ToLower
            pclass = pclass.ToLower
            pbaseclass = LTrim(pbaseclass).ToLower


            ' Skips rows with no name, the data environment, and anything whose parent path
            ' contains "grid" or "column". The path is already lowercased, so the match ignores
            ' case.
            If Not obj = "" And Not obj = "dataenvironment" And pparent.IndexOf("grid") < 0 _
            And pparent.IndexOf("column") < 0 Then

                Controls_Pages(cc, 1) = pbaseclass

                Dim temp_parent As String = pparent.Replace(".", "_")
                Controls_Pages(cc, 2) = temp_parent
                Controls_Pages(cc, 3) = pprops

                If Not temp_parent = "" Then
                    ' Joins the dotted parent path to the name, so "form1.page1" and "text1" give
                    ' "form1_page1_text1" and same-named controls on different pages stay
                    ' distinct.
                    Controls_Pages(cc, 0) = temp_parent & "_" & obj
                Else
                    Controls_Pages(cc, 0) = obj
                End If

                Controls_Pages(cc, 4) = pmethods
                Controls_Pages(cc, 5) = pclass
                cc = cc + 1


                ' When Form1.edmocos is 1, reading stops once five controls are stored.
                If cc > 4 And Form1.edmocos = 1 Then
                    Exit Do
                End If

            End If


        Loop

        ' The connection stays open until the reader loop ends, because dreader reads through it.
        ocommand.Connection.Close()
        ProgressBar1.Value = 30

        Dim i As Integer
        ' build properties for objects


        For i = 0 To Controls_Pages.GetUpperBound(0)


            If Controls_Pages Is Nothing Then Exit For
            'end of conversion

            ' retrieve objects from array and attach properties from array

            Dim Prop As String
            Dim Methods_code As String
            Dim oclass As String
            Dim baseclass As String
            obj = Controls_Pages(i, 0)

            oclass = Controls_Pages(i, 5)

            baseclass = Controls_Pages(i, 1)
            Dim parent As String = Controls_Pages(i, 2)
            Prop = Controls_Pages(i, 3)
            Methods_code = Controls_Pages(i, 4)

            If baseclass = "form" Then
                set_properties_form(Prop)

            Else
                ' if it is not a page or a form, then it is something that goes inside a page
                ' (pages can only go inside a form, and nothing goes inside a page)

                smultiline = False
                If baseclass = "editbox" Then
                    smultiline = True
                    baseclass = "textbox"
                End If

                set_object_properties(obj, oclass, baseclass, Prop, parent)

                If Not Methods_code = "" Then
                    '  write_methods objects_code methods to file
                    write_methods(VBfile_Module, obj, Methods_code, True)
                    write_methods(Foxfile_ClassDLL, obj, Methods_code, False)
                End If


            End If

        Next i

        ProgressBar1.Value = 40

        ' The closing lines must be written before each file is closed.
        Write_End_File(VBfile_Module, True)
        VBfile_Module.Close()

        Write_End_File(Foxfile_ClassDLL, False)
        Foxfile_ClassDLL.Close()

        ProgressBar1.Value = 50

        CreateVbFile(ofile)
        ofile.Close()

        ProgressBar1.Value = 60

    End Sub

    Private Sub add_to_wrong_texts(ByVal objname As String, ByVal frm_capt As String)
        ' Each call fills the next row, so Arr_undefined_texts needs a free row at index iwrg.
        Arr_undefined_texts(iwrg, 0) = objname & ".Caption"
        Arr_undefined_texts(iwrg, 1) = frm_capt.Trim
        iwrg = iwrg + 1
    End Sub

    Private Sub set_properties_form(ByVal frm_properties As String)

        '=====================================================================================================
        frm_name = obj.Trim

        Dim lines() As String = frm_properties.Split(vbCr)
        Dim cont As Integer
        Dim pos1, pos2, pos3, pos4 As Integer


        For cont = 0 To lines.GetUpperBound(0)

            ' "Caption" also matches HalfHeightCaption, which is excluded here.
            If lines(cont).IndexOf("Caption") >= 0 And lines(cont).IndexOf("HalfHeightCaption") < 0 Then
                Dim lc_caption As String
                lc_caption = lines(cont)
                lc_caption = lc_caption.Replace("Caption = ", "").Trim

                pos1 = lc_caption.IndexOf("""")
                If pos1 = 0 Then

                    frm_caption = lc_caption.Substring(pos1 + 1, lc_caption.Length - pos1 - 2)
                    frm_caption = """" & frm_caption.Trim & """"
                Else
                    'if the content of the caption exists but it has no double parenthesis surrounding, less the first and last char to add later the parenthesis.
                    '=============================================================================================================
                    frm_caption = ""
                    ' An unquoted caption becomes an empty quoted string, and the raw text is
                    ' logged through add_to_wrong_texts for checking later.
                    frm_caption = """" & frm_caption & """"

                    'WRITE this data into a text file for checking later if the strings have been translated into the language resource file
                    add_to_wrong_texts(frm_name, lc_caption)

                End If
            End If


            ' Any line containing "Width" matches, so the last such line in the block sets
            ' frm_width.
            If lines(cont).IndexOf("Width") >= 0 Then
                pos2 = lines(cont).IndexOf("=")
                frm_width = lines(cont).Substring(pos2 + 1, lines(cont).Length - pos2 - 1)
                frm_width = frm_width.Trim
                If frm_width = "" Then
                    frm_width = "100"
                End If
            End If


            If lines(cont).IndexOf("Height") >= 0 And lines(cont).IndexOf("HalfHeightCaption") < 0 Then
                pos3 = lines(cont).IndexOf("=")
                frm_height = lines(cont).Substring(pos3 + 1, lines(cont).Length - pos3 - 1)
                frm_height = frm_height.Trim
                If frm_height = "" Then
                    frm_height = "100"
                End If
                ' Adds 35 to the height, stored back as text: "300" becomes "335".
                frm_height = (CDbl(frm_height)) + 35
            End If

            If lines(cont).IndexOf("BackColor") >= 0 And lines(cont).IndexOf("HalfHeightCaption") < 0 Then
                pos4 = lines(cont).IndexOf("=")
                frm_backcolor = lines(cont).Substring(pos4 + 1, lines(cont).Length - pos4 - 1)
                frm_backcolor = frm_backcolor.Trim
                ' Width grows by 5 only when a BackColor line is read, so it relies on a Width
                ' line earlier in the block; "400" becomes "405".
                frm_width = (CDbl(frm_width)) + 5
            End If

        Next cont

    End Sub

    ''' <summary>
    ''' Empties the form's values, sets every counter to 0 and sizes every array with room for the
    ''' rows of a screen, so each screen of a batch starts clean.
    ''' </summary>
    Private Sub reset_values()
        Const max_rows As Integer = 999
        frm_name = ""
        frm_caption = ""
        frm_width = ""
        frm_height = ""
        frm_backcolor = ""
        cc = 0 : iwrg = 0 : l = 0 : x = 0 : g = 0 : h = 0 : n = 0 : gp = 0
        pic = 0 : rd = 0 : spn = 0 : c = 0 : p = 0 : ls = 0 : d = 0
        ReDim Controls_Pages(max_rows, 5)
        ReDim Arr_undefined_texts(max_rows, 1)
        ReDim TabPageNames(max_rows, 2)
        ReDim Pages(max_rows)
        ReDim labels(max_rows)
        ReDim texts(max_rows)
        ReDim radios(max_rows)
        ReDim spinners(max_rows)
        ReDim combos(max_rows)
        ReDim Cmds(max_rows)
        ReDim checks(max_rows)
        ReDim listboxes(max_rows)
        ReDim TabControls(max_rows)
        ReDim Picts(max_rows)
        ReDim panels(max_rows)
        ReDim grpboxes(max_rows)
        ReDim DataGrids(max_rows)
    End Sub

    ''' <summary>
    ''' Reads the "Name = value" lines of one control's PROPERTIES and hands the control to the
    ''' Add_to_ routine of its base class. Members written inside their owner's PROPERTIES
    ''' ("Page1.Caption", "Option1.Left") are the pages of a page frame and the buttons of an
    ''' option group. Caption and ToolTipText stay as written, since they are pasted as Visual
    ''' Basic expressions; FontName and Picture lose their quotes.
    ''' </summary>
    Private Sub set_object_properties(ByVal sname As String, ByVal sclass As String, ByVal sbaseclass As String, ByVal sprops As String, ByVal objparent As String)
        If sname = "" Then Exit Sub
        Dim props As New Dictionary(Of String, String)
        Dim members As New List(Of String)
        For Each line As String In sprops.Split(vbCr)
            line = line.Trim(vbLf, " "c)
            Dim pos As Integer = line.IndexOf("=")
            If pos > 0 Then
                Dim key As String = line.Substring(0, pos).Trim.ToLower
                props(key) = line.Substring(pos + 1).Trim
                If key.IndexOf(".") > 0 AndAlso Not members.Contains(key.Substring(0, key.IndexOf("."))) Then
                    members.Add(key.Substring(0, key.IndexOf(".")))
                End If
            End If
        Next
        Dim v = Function(key As String) If(props.ContainsKey(key), props(key), "")
        Dim sfont As String = v("fontname").Replace("""", "")

        Select Case sbaseclass
            Case "label"
                Add_to_label_array(objparent, sname, v("caption"), v("left"), v("top"), v("width"), v("height"), v("tabindex"), sfont, v("fontsize"))
            Case "textbox"
                Add_to_text_array(objparent, sname, v("tooltiptext"), v("left"), v("top"), v("width"), v("height"), v("tabindex"), _
                                  v("enabled").ToUpper <> ".F.", Val(v("maxlength")), smultiline, sfont, v("fontsize"))
            Case "combobox"
                Add_to_combo_array(objparent, sname, v("tooltiptext"), v("left"), v("top"), v("width"), v("height"), v("tabindex"), sfont, v("fontsize"))
            Case "listbox"
                Add_to_list_array(objparent, sname, v("tooltiptext"), v("left"), v("top"), v("width"), v("height"), v("tabindex"), sfont, v("fontsize"))
            Case "commandbutton"
                Add_to_cmds_array(objparent, sname, v("caption"), v("tooltiptext"), v("left"), v("top"), v("width"), v("height"), v("tabindex"), sfont, v("fontsize"))
            Case "checkbox"
                Add_to_check_array(objparent, sname, v("caption"), v("tooltiptext"), v("left"), v("top"), v("width"), v("height"), v("tabindex"), sfont, v("fontsize"))
            Case "spinner"
                Add_to_spinner_Array(objparent, sname, v("left"), v("top"), v("width"), v("height"), v("tabindex"))
            Case "image"
                Add_to_picture_Array(objparent, sname, v("left"), v("top"), v("width"), v("height"), v("tabindex"), v("picture").Replace("""", ""))
            Case "grid"
                Add_to_DataGrid_Array(objparent, sname, v("left"), v("top"), v("width"), v("height"), v("tabindex"))
            Case "shape"
                Add_to_groupbox_Array(objparent, sname, v("left"), v("top"), v("width"), v("height"), v("tabindex"))
            Case "container", "optiongroup"
                Add_to_panel_Array(objparent, sname, v("left"), v("top"), v("width"), v("height"), v("tabindex"), v("backcolor"))
                If sbaseclass = "optiongroup" Then
                    ' Each button gets a row of its own whose parent is the group, so getparent
                    ' places it inside the group's panel.
                    For Each m As String In members
                        Dim rname As String = sname & "_" & m
                        Controls_Pages(cc, 0) = rname
                        Controls_Pages(cc, 1) = "optionbutton"
                        Controls_Pages(cc, 2) = sname
                        Controls_Pages(cc, 3) = ""
                        cc = cc + 1
                        Add_to_radio_array(sname, rname, v(m & ".caption"), v(m & ".tooltiptext"), v(m & ".left"), v(m & ".top"), v(m & ".width"), v(m & ".height"), v(m & ".tabindex"))
                    Next
                End If
            Case "pageframe"
                ' TabPageNames and Pages are filled side by side from their first free row.
                Dim k As Integer = 0
                Do While TabPageNames(k, 0) IsNot Nothing
                    k += 1
                Loop
                For Each m As String In members
                    Dim pname As String = v(m & ".name").Replace("""", "").ToLower
                    If pname = "" Then pname = m
                    TabPageNames(k, 0) = pname
                    TabPageNames(k, 1) = sname
                    TabPageNames(k, 2) = v(m & ".caption")
                    Pages(k) = New TabPage(TabPageNames(k, 2))
                    Pages(k).Name = sname & "_" & pname
                    k += 1
                Next
                Add_to_tabcontrol_array(objparent, sname, Val(v("pagecount")), v("left"), v("top"), v("width"), v("height"), v("tabindex"))
        End Select
    End Sub

End Class
