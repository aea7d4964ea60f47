Imports System.IO
Imports System.Reflection
Imports System.Text
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.VisualBasic

' The tests drive one Windows Forms message loop at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module Helpers

    ''' <summary>What the dialogs that the tests answered said, in order.</summary>
    Public Said As New List(Of String)

    ''' <summary>A screen row: base class, name, parent path, METHODS and PROPERTIES lines.</summary>
    Public Function Row(ByVal baseclass As String, ByVal objname As String, ByVal parent As String, ByVal methods As String, ByVal ParamArray props() As String) As String()
        ' The array puts properties before methods, unlike the parameters, because WriteScreen
        ' reads index 3 as PROPERTIES and 4 as METHODS; each property line ends with CRLF.
        Return {baseclass, objname, parent, String.Concat(props.Select(Function(p) p & vbCrLf)), methods}
    End Function

    ''' <summary>
    ''' Writes NAME.scx and NAME.sct in the layout of shared/scx-format.md: a COMMENT row, the data
    ''' environment, the given rows and a closing COMMENT row. Returns the .scx path.
    ''' </summary>
    Public Function WriteScreen(ByVal folder As String, ByVal name As String, ByVal ParamArray rows()() As String) As String
        ' An all-empty first row becomes the opening COMMENT record, as the trailing empty row
        ' becomes the closing one.
        Dim all As New List(Of String()) From {New String() {"", "", "", "", ""}, New String() {"dataenvironment", "Dataenvironment", "", "", ""}}
        all.AddRange(rows)
        all.Add({"", "", "", "", ""})
        Dim memo As New MemoryStream()
        ' The memo file begins with a 512-byte header, so the first memo lands at block 512 / 64 =
        ' 8.
        memo.SetLength(512)
        memo.Position = 512
        Dim recs As New BinaryWriter(New MemoryStream())
        For Each r In all
            ' The leading space is each record's deletion flag, which the OleDb stub compares with
            ' "*"; the eight characters after it fill the PLATFORM field.
            recs.Write(Encoding.ASCII.GetBytes(If(r(1) = "", " COMMENT ", " WINDOWS ")))
            ' The base class is written twice, as CLASS and as BASECLASS, in the order of the
            ' memos array below.
            For Each memo_text As String In {r(0), r(0), r(1), r(2), r(3), r(4)}
                Dim block As Integer = 0
                If memo_text <> "" Then
                    ' The memo length is always a multiple of 64 here, so this is the exact number
                    ' of the next free block.
                    block = CInt(memo.Length \ 64)
                    Dim data() As Byte = Encoding.GetEncoding(1252).GetBytes(memo_text)
                    ' Each memo block starts with a big-endian type and a big-endian length, the
                    ' bytes the stub reads at offsets 4 to 7.
                    memo.Write(BigEndian(1), 0, 4)
                    memo.Write(BigEndian(data.Length), 0, 4)
                    memo.Write(data, 0, data.Length)
                    ' Pads to the next 64-byte boundary: five data bytes at 512 end at 525, which
                    ' is padded to 576, so the next memo gets block 9.
                    memo.SetLength(((memo.Length + 63) \ 64) * 64)
                    memo.Position = memo.Length
                End If
                ' An empty text gets block 0, which the stub reads back as an empty string.
                recs.Write(block)
            Next
        Next
        Dim memos() As String = {"CLASS", "BASECLASS", "OBJNAME", "PARENT", "PROPERTIES", "METHODS"}
        Dim head As New BinaryWriter(New MemoryStream())
        head.Write(New Byte() {&H30, 126, 12, 16})
        head.Write(all.Count)
        ' The header length: 32 bytes, seven 32-byte field descriptors and 264 bytes after them
        ' give 520, where the records start.
        head.Write(CShort(32 + 32 * 7 + 264))
        ' The record length is one flag byte, eight bytes of PLATFORM and six 4-byte memo
        ' pointers, giving 33.
        head.Write(CShort(9 + 4 * memos.Length))
        head.Write(New Byte(15) {})
        head.Write(New Byte() {2, 3, 0, 0})
        ' Field offsets start at 1 because byte 0 of a record is the deletion flag.
        Dim offset As Integer = 1
        ' Each descriptor is 32 bytes: an 11-byte name, a type letter, a 4-byte offset at +12 and
        ' a length byte at +16, as the stub reads them.
        For Each field In {"PLATFORM"}.Concat(memos)
            head.Write(Encoding.ASCII.GetBytes(field.PadRight(11, Chr(0))))
            head.Write(CByte(AscW(If(field = "PLATFORM", "C", "M"))))
            head.Write(offset)
            head.Write(CByte(If(field = "PLATFORM", 8, 4)))
            head.Write(New Byte(14) {})
            offset += If(field = "PLATFORM", 8, 4)
        Next
        ' The 0x0D byte ends the field list, which is where the stub's descriptor loop stops.
        head.Write(CByte(&HD))
        head.Write(New Byte(262) {})
        head.Write(CType(recs.BaseStream, MemoryStream).ToArray())
        head.Write(CByte(&H1A))
        Dim scx As String = Path.Combine(folder, name & ".scx")
        File.WriteAllBytes(scx, CType(head.BaseStream, MemoryStream).ToArray())
        Dim bytes() As Byte = memo.ToArray()
        ' The first four bytes hold the next free block in big-endian form, and byte 7 set to 64
        ' makes the block size the stub computes as 0 * 256 + 64.
        BigEndian(CInt(memo.Length \ 64)).CopyTo(bytes, 0)
        bytes(7) = 64
        File.WriteAllBytes(Path.ChangeExtension(scx, ".sct"), bytes)
        Return scx
    End Function

    ''' <summary>
    ''' BitConverter gives the machine's byte order, so on a little-endian machine the reversal
    ''' yields the big-endian order the memo file needs.
    ''' </summary>
    Private Function BigEndian(ByVal value As Integer) As Byte()
        Dim b() As Byte = BitConverter.GetBytes(value)
        Array.Reverse(b)
        Return b
    End Function

    Public Function NewFolder() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "vfp2vb_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    ''' <summary>Runs Form3.Convert on a screen into a folder, as the convert button does.</summary>
    Public Function Convert(ByVal form As Form3, ByVal scx As String, ByVal dest As String) As Boolean
        form.TextBox1.Text = scx
        ' Fills the screen path box and the private destination field, as the UI would, then calls
        ' the private Convert by reflection.
        GetType(Form3).GetField("pathds", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(form, dest)
        Dim args() As Object = {False}
        GetType(Form3).GetMethod("Convert", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, args)
        ' Reflection's Invoke copies the ByRef Boolean back into args, so args(0) holds the result
        ' Convert set.
        Return CBool(args(0))
    End Function

    ''' <summary>
    ''' Answers the next dialogs that open, one step each: the button to click, and for a file
    ''' dialog the file name to type first ("Open|/path/a.scx"). Message box texts go into Said.
    ''' </summary>
    Public Sub Answer(ByVal ParamArray steps() As String)
        Dim queue As New Queue(Of String)(steps)
        ' A Windows Forms timer ticks on the UI thread, so it also runs inside the message loop of
        ' a modal dialog that Convert opens.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick,
            Sub()
                ' The form whose type is nested in another type is taken as the dialog; when none
                ' is open yet, the step waits for a later tick.
                Dim dialog As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType().DeclaringType IsNot Nothing)
                If dialog Is Nothing Then Exit Sub
                Dim parts() As String = queue.Dequeue().Split("|"c)
                ' The timer stops once the last step is taken, since a further tick would call
                ' Dequeue on an empty queue, which throws.
                If queue.Count = 0 Then t.Stop()
                Dim text As FieldInfo = dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                If text IsNot Nothing Then Said.Add(CStr(text.GetValue(dialog)))
                Dim all As List(Of Control) = AllControls(dialog)
                ' A file name goes into the first editable drop-down combo box before the button
                ' is clicked.
                If parts.Length > 1 Then all.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = parts(1)
                ' The button must match the step's text exactly; First throws when no button has
                ' that text.
                all.OfType(Of Button).First(Function(b) b.Text = parts(0)).PerformClick()
            End Sub
        t.Start()
    End Sub

    Private Function AllControls(ByVal parent As Control) As List(Of Control)
        Dim all As New List(Of Control)
        ' Collects every descendant depth first, so buttons nested inside panels are found as
        ' well.
        For Each c As Control In parent.Controls
            all.Add(c)
            all.AddRange(AllControls(c))
        Next
        Return all
    End Function

    ''' <summary>
    ''' Compiles a converted screen's NAME.vb and NAME_Module_Main.vb with System.Drawing and Windows
    ''' Forms imported, opens the form and returns NAME.vb's text with its lines ended by LF.
    ''' </summary>
    Public Function CompileAndOpen(ByVal dir As String, ByVal name As String) As String
        Dim files() As String = {Path.Combine(dir, name & ".vb"), Path.Combine(dir, name & "_Module_Main.vb")}
        Dim options As New VisualBasicCompilationOptions(OutputKind.DynamicallyLinkedLibrary,
            globalImports:=GlobalImport.Parse("System", "System.Drawing", "System.Windows.Forms"))
        ' References only the assemblies that hold these types: the core library, Windows Forms,
        ' System.Drawing, the Visual Basic runtime and System.
        Dim refs = {GetType(Object), GetType(Form), GetType(System.Drawing.Point), GetType(Microsoft.VisualBasic.Constants), GetType(Uri)}.
            Select(Function(t) MetadataReference.CreateFromFile(t.Assembly.Location))
        Dim compilation = VisualBasicCompilation.Create(name, files.Select(Function(f) VisualBasicSyntaxTree.ParseText(File.ReadAllText(f))), refs, options)
        Dim pe As New MemoryStream()
        Dim result = compilation.Emit(pe)
        ' On failure, the message lists every diagnostic the compiler gave.
        Assert.True(result.Success, String.Join(vbLf, result.Diagnostics))
        ' The generated class is named after the screen with hyphens turned into underscores;
        ' showing the form runs its Load handler, and Using disposes it afterwards.
        Using generated As Form = CType(Activator.CreateInstance(Assembly.Load(pe.ToArray()).GetType(name.Replace("-", "_"))), Form)
            generated.Show()
        End Using
        Return File.ReadAllText(files(0)).Replace(vbCrLf, vbLf)
    End Function

End Module
