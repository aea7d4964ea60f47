' Drives a converter window: buttons pick one or many .scx screen files and an output folder, then
' hand each screen to Convert, and failures go to a per-screen error file. Helpers used during
' conversion open the two output files, a VB module and a .prg class, either fresh or for
' appending, and write the generated form's Load handler. Paths pass between steps through shared
' fields: myfilename and pathds, set by the buttons, feed create_files, prep_files and
' write_error. The VBfile_Module and Foxfile_ClassDLL writers opened there stay in fields for
' later writing, and the progress bar is hidden on load and reset after each run.
Imports System.IO
Partial Public Class Form3
    Inherits System.Windows.Forms.Form

    Dim Pages() As TabPage
    ''' <summary>
    ''' Folder of the chosen screen; Button2 and Button5 start it at the current directory, and
    ''' Button2 then narrows it to the selected file's folder.
    ''' </summary>
    Dim cnv_pathds As String
    Dim Module_Name As String
    Dim Fox_Class As String

    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Writes into F the source text of a Load handler for the generated form, naming the sub after
    ''' myfilename_s and setting the caption from frm_caption. Only control texts and tooltips
    ''' containing IIF are written again, unquoted, so they land in the generated code as
    ''' expressions, and the undefined texts are appended as comment lines.
    ''' </summary>
    Private Sub Create_proc_load(ByVal F As StreamWriter)

        F.WriteLine("Private Sub " + myfilename_s + "_Load(ByVal sender As System.Object, " + _
                    "ByVal e As System.EventArgs) Handles MyBase.Load")

        F.WriteLine("Me.text = " + frm_caption)

        Dim ix As Integer = 0
        Dim iy As Integer = 0
        ' Each control array is filled from index 0, and the first Nothing entry ends its scan, so
        ' unused trailing slots are skipped.
        For ix = iy To labels.GetUpperBound(0)
            If labels(ix) Is Nothing Then
                Exit For
            End If
            Dim labtxt As String = ""
            ' Uppercasing makes the IIF test case-insensitive for the visible text, while the
            ' tooltip tests below compare the raw string and so match only uppercase IIF.
            labtxt = labels(ix).Text.Trim.ToUpper
            If labtxt.IndexOf("IIF") >= 0 Then
                F.WriteLine(labels(ix).Name + ".text = " + labels(ix).Text)
            End If
        Next

        For ix = iy To checks.GetUpperBound(0)
            If checks(ix) Is Nothing Then
                Exit For
            End If
            Dim labtxt As String = ""
            Dim labtxt2 As String = ""
            labtxt = checks(ix).Text.Trim.ToUpper
            If labtxt.IndexOf("IIF") >= 0 Then
                F.WriteLine(checks(ix).Name + ".text = " + checks(ix).Text)
            End If
            labtxt2 = Me.ToolTip1.GetToolTip(checks(ix))
            If labtxt2.IndexOf("IIF") >= 0 Then
                ' The added vbCrLf puts a blank line after each tooltip call that is written.
                F.WriteLine("Me.tooltip1.settooltip(" + checks(ix).Name + ", " + _
                "" + labtxt2 + ")" + vbCrLf)
            End If
        Next

        For ix = iy To radios.GetUpperBound(0)
            If radios(ix) Is Nothing Then
                Exit For
            End If
            Dim labtxt As String = ""
            Dim labtxt2 As String = ""
            labtxt = radios(ix).Text.Trim.ToUpper
            If labtxt.IndexOf("IIF") >= 0 Then
                F.WriteLine(radios(ix).Name + ".text = " + radios(ix).Text)
            End If
            labtxt2 = Me.ToolTip1.GetToolTip(radios(ix))
            If labtxt2.IndexOf("IIF") >= 0 Then
                F.WriteLine("Me.tooltip1.settooltip(" + radios(ix).Name + ", " + _
                "" + labtxt2 + ")" + vbCrLf)
            End If
        Next

        For ix = iy To Cmds.GetUpperBound(0)
            If Cmds(ix) Is Nothing Then
                Exit For
            End If
            Dim labtxt As String = ""
            labtxt = Cmds(ix).Text.Trim.ToUpper
            If labtxt.IndexOf("IIF") >= 0 Then
                F.WriteLine(Cmds(ix).Name + ".text = " + Cmds(ix).Text)
            End If
            Dim labtxt2 As String = Me.ToolTip1.GetToolTip(Cmds(ix))
            If labtxt2.IndexOf("IIF") >= 0 Then
                F.WriteLine("Me.tooltip1.settooltip(" + Cmds(ix).Name + ", " + _
                "" + labtxt2 + ")" + vbCrLf)
            End If
        Next

        For ix = iy To Pages.GetUpperBound(0)
            If Pages(ix) Is Nothing Then
                Exit For
            End If
            Dim labtxt As String = ""
            labtxt = Pages(ix).Text.Trim.ToUpper
            If labtxt.IndexOf("IIF") >= 0 Then
                F.WriteLine(Pages(ix).Name + ".text = " + Pages(ix).Text)
            End If
            Dim labtxt2 As String = Me.ToolTip1.GetToolTip(Pages(ix))
            If labtxt2.IndexOf("IIF") >= 0 Then
                F.WriteLine("Me.tooltip1.settooltip(" + Pages(ix).Name + ", " + _
                "" + labtxt2 + ")" + vbCrLf)
            End If
        Next

        ' Arr_undefined_texts has two columns per row, and both become VB comment lines. Line
        ' breaks are stripped first because a comment ends at the line break, e.g. a row
        ' ("Label1", "first" & vbCrLf & "second") yields 'Label1 and 'firstsecond.
        For ix = iy To Arr_undefined_texts.GetUpperBound(0)
            If Arr_undefined_texts(ix, 0) Is Nothing Then
                Exit For
            End If
            Dim labtxt As String = ""
            labtxt = Arr_undefined_texts(ix, 0)
            labtxt = labtxt.Replace(vbCrLf, "").Trim
            labtxt = labtxt.Replace(vbCr, "").Trim
            F.WriteLine("'" + labtxt)
            labtxt = Arr_undefined_texts(ix, 1)
            labtxt = labtxt.Replace(vbCrLf, "").Trim
            labtxt = labtxt.Replace(vbCr, "").Trim
            F.WriteLine("'" + labtxt)
        Next

        F.WriteLine("End Sub")

    End Sub

    Private Sub Form3_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Hidden until a conversion runs; Button1 and Button5 hide it again when they finish.
        Me.ProgressBar1.Visible = False

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        ' Selects a single screen file. After a Button5 run the dialog's Multiselect stays True,
        ' but only FileName is read here.
        cnv_pathds = Directory.GetCurrentDirectory()
        Me.OpenFileDialog1.Title = "Choose the screen file"
        Me.OpenFileDialog1.InitialDirectory = cnv_pathds
        Me.OpenFileDialog1.AddExtension = True
        Me.OpenFileDialog1.Filter = "Scx Files|*.scx"
        Me.OpenFileDialog1.DefaultExt = ".scx"
        Me.OpenFileDialog1.CheckFileExists = True
        Me.OpenFileDialog1.FileName = ""
        Me.OpenFileDialog1.ShowDialog()
        ' The ShowDialog result is not checked; an empty FileName after the dialog is treated as a
        ' cancel.
        If (Me.OpenFileDialog1.FileName <> "") Then
        Else
            MsgBox("No screen file has been selected!.")
            Exit Sub
        End If
        Me.TextBox1.Text = Me.OpenFileDialog1.FileName
        ' myfilename keeps the full path, lowercased and left-trimmed, and the .scx check is a
        ' substring test on it.
        Me.myfilename = LTrim(Me.OpenFileDialog1.FileName).ToLower
        If Me.myfilename.IndexOf(".scx") < 0 Then
            MsgBox("You have choose an invalid screen file!.", vbCritical, "Warning")
            Exit Sub
        End If
        Dim ix As Integer = 0
        ' E.g. C:\Screens\Main.scx gives myfilename c:\screens\main.scx and cnv_pathds c:\screens,
        ' the text before the last separator.
        ix = Me.myfilename.LastIndexOf(Path.DirectorySeparatorChar)
        cnv_pathds = Me.myfilename.Substring(0, ix)
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        ' The chosen folder becomes pathds, the output folder for create_files and prep_files; a
        ' cancelled dialog leaves SelectedPath at the current directory, and that is used instead.
        Me.FolderBrowserDialog1.SelectedPath = Directory.GetCurrentDirectory()
        Me.FolderBrowserDialog1.ShowDialog()
        Me.TextBox2.Text = Me.FolderBrowserDialog1.SelectedPath
        Me.pathds = TextBox2.Text.Trim

    End Sub

    ''' <summary>
    ''' Starts both output files from scratch: any existing file is removed, a new one is created
    ''' and its header is written, with True for the VB module and False for the .prg class. Both
    ''' writers stay open in fields, since nothing here closes them.
    ''' </summary>
    Private Sub create_files()

        ' Both names are pathds, a backslash, myfilename and a fixed suffix, built the same way in
        ' prep_files, so the two methods target the same pair of files.
        Me.Module_Name = Me.pathds + "\" + Me.myfilename + "_Module_Main.vb"
        Me.Fox_Class = Me.pathds + "\" + Me.myfilename + "_DllClass_Main.prg"
        System.IO.File.Delete(Me.Module_Name)
        Me.VBfile_Module = New StreamWriter(New FileStream(Me.Module_Name, _
                     FileMode.Create, FileAccess.Write))
        Me.Write_header_File(Me.VBfile_Module, True)

        System.IO.File.Delete(Me.Fox_Class)
        Me.Foxfile_ClassDLL = New StreamWriter(New FileStream(Me.Fox_Class, FileMode.Create, _
                                              FileAccess.Write))
        Me.Write_header_File(Me.Foxfile_ClassDLL, False)
    End Sub

    ''' <summary>
    ''' Reopens both output files to add to their previous content. It writes a blank line before
    ''' the header when that content already contained End Module or ENDDEFINE.
    ''' </summary>
    Private Sub prep_files()

        Me.Module_Name = Me.pathds + "\" + Me.myfilename + "_Module_Main.vb"
        Me.Fox_Class = Me.pathds + "\" + Me.myfilename + "_DllClass_Main.prg"

        Dim myfile_Module As String = ""
        Dim myfile_Fox As String = ""

        ' A missing or unreadable module file is ignored, which leaves myfile_Module empty so the
        ' header goes in without the leading blank line; FileMode.Append below then creates the
        ' file.
        Try
            Dim fs As New System.IO.StreamReader(New FileStream(Me.Module_Name, _
           FileMode.Open, FileAccess.Read, FileShare.Read))
            myfile_Module = fs.ReadToEnd()
            fs.Close()
        Catch ex As Exception
        End Try

        Me.VBfile_Module = New StreamWriter(New FileStream(Me.Module_Name, _
                     FileMode.Append, FileAccess.Write))
        If myfile_Module.IndexOf("End Module") > 0 Then
            Me.VBfile_Module.WriteLine("")
            Me.Write_header_File(Me.VBfile_Module, True)
        Else
            Me.Write_header_File(Me.VBfile_Module, True)
        End If

        Try
            Dim fs As New System.IO.StreamReader(New FileStream(Me.Fox_Class, _
           FileMode.Open, FileAccess.Read, FileShare.Read))
            myfile_Fox = fs.ReadToEnd()
            fs.Close()
        Catch ex As Exception
        End Try

        Me.Foxfile_ClassDLL = New StreamWriter(New FileStream(Me.Fox_Class, FileMode.Append, _
                                              FileAccess.Write))
        If myfile_Fox.IndexOf("ENDDEFINE") > 0 Then
            Me.Foxfile_ClassDLL.WriteLine("")
            Me.Write_header_File(Me.Foxfile_ClassDLL, False)
        Else
            Me.Write_header_File(Me.Foxfile_ClassDLL, False)
        End If

    End Sub


    ''' <summary>
    ''' Batch mode: every selected screen is converted into a fixed destination folder, which
    ''' replaces any folder picked with Button4.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        cnv_pathds = Directory.GetCurrentDirectory()
        Me.OpenFileDialog1.Title = "Choose the screen file"
        Me.OpenFileDialog1.InitialDirectory = cnv_pathds
        Me.OpenFileDialog1.AddExtension = True
        Me.OpenFileDialog1.Filter = "Scx Files|*.scx"
        Me.OpenFileDialog1.DefaultExt = ".scx"
        Me.OpenFileDialog1.CheckFileExists = True
        Me.OpenFileDialog1.Multiselect = True
        Me.OpenFileDialog1.FileName = ""
        Me.OpenFileDialog1.ShowDialog()
        If (Me.OpenFileDialog1.FileName <> "") Then
        Else
            MsgBox("No screen file has been selected!.")
            Exit Sub
        End If

        Me.TextBox2.Text = "C:\vfp2vb_form_converter\Dest_screens"
        Me.pathds = TextBox2.Text

        Dim i As Integer
        ' An exception from one file is logged by write_error and the loop goes on with the next,
        ' so one bad screen does not stop the batch; succeeded is not read here.
        For i = 0 To Me.OpenFileDialog1.FileNames.Length - 1
            Try
                Me.TextBox1.Text = (OpenFileDialog1.FileNames(i))
                Dim succeeded As Boolean
                Convert(succeeded)
            Catch myex As Exception
                Me.write_error(myex.Message)
            End Try
        Next i

        ' The bar is set to 100 and Done is shown even when some files failed.
        Me.ProgressBar1.Value = 100

        MsgBox("Done", MsgBoxStyle.Information, "Conversion")
        Me.ProgressBar1.Visible = False
        Me.ProgressBar1.Value = 0

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' Converts the screen of TextBox1 into the folder chosen with Button4.
        Dim succeeded As Boolean
        ' succeeded starts False, so the Done message appears only when Convert leaves it True,
        ' and the bar is hidden and reset either way.
        Try
            Convert(succeeded)
        Catch myex As Exception
            Me.write_error(myex.Message)
        End Try

        If succeeded Then
            Me.ProgressBar1.Value = 100
            MsgBox("Done", MsgBoxStyle.Information, "Conversion")
        End If
        Me.ProgressBar1.Visible = False
        Me.ProgressBar1.Value = 0

    End Sub

    ''' <summary>
    ''' Writes mes to a fixed error folder, in a file named from myfilename plus _Error_Cnv.txt.
    ''' FileMode.Create overwrites, so only the latest message for a screen is kept.
    ''' </summary>
    Private Sub write_error(ByVal mes)
        Dim Error_Name As String = "C:\vfp2vb_form_converter\noconverted\" + Me.myfilename
        Dim myfile_Error As New StreamWriter(New FileStream(Error_Name + "_Error_Cnv.txt", _
                                                 FileMode.Create, FileAccess.Write))
        myfile_Error.Write(mes)
        myfile_Error.Close()
    End Sub

    Private Sub Panel2_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel2.Paint

    End Sub

End Class
