' Stand-in for the Visual FoxPro OLE DB provider (vfpoledb.1), which Mono's System.Data.OleDb
' cannot load. Compiled into the program, these classes take the place of the framework's
' System.Data.OleDb classes of the same names, with only the members that Form3.Convert calls.
' They read the table named in "select * from NAME" (a DBF such as NAME.scx) and its memo file
' (NAME.sct) from the connection's folder, in the layout of shared/scx-format.md.
Imports System.IO
Imports System.Text

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Private ReadOnly connection_string As String
        Friend Folder As String

        Public Sub New(ByVal connectionString As String)
            connection_string = connectionString
        End Sub

        Public Sub Open()
            Dim provider As String = ""
            For Each part As String In connection_string.Split(";"c)
                Dim pos As Integer = part.IndexOf("=")
                If pos < 0 Then Continue For
                Select Case part.Substring(0, pos).Trim.ToLower
                    Case "provider"
                        provider = part.Substring(pos + 1).Trim
                    Case "data source"
                        Folder = part.Substring(pos + 1).Trim
                End Select
            Next
            If Not provider.ToLower.StartsWith("vfpoledb") Then
                Throw New InvalidOperationException("The '" & provider & "' provider is not registered on the local machine.")
            End If
            If Not Directory.Exists(Folder) Then
                Throw New DirectoryNotFoundException("Invalid path or file name: " & Folder)
            End If
        End Sub

        ''' <summary>
        ''' The framework's Close releases the connection, but this one does nothing, since Open
        ''' here only parses the string and checks the folder.
        ''' </summary>
        Public Sub Close()
        End Sub
    End Class

    Public Class OleDbCommand
        Public Connection As OleDbConnection
        Public CommandText As String

        Public Function ExecuteReader() As OleDbDataReader
            ' The framework's ExecuteReader throws when the connection is not open, but this stub
            ' never checks that Open was called and reads the files straight away.
            Return New OleDbDataReader(ReadTable())
        End Function

        ' Reads the live records of the table after "from", each memo field as its text.
        Friend Function ReadTable() As DataTable
            Dim words() As String = CommandText.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            Dim table_file As String = Path.Combine(Connection.Folder, words(Array.FindIndex(words, Function(w) w.ToLower = "from") + 1))
            Dim memo As Byte() = File.ReadAllBytes(Path.ChangeExtension(table_file, ".sct"))
            Dim dbf As Byte() = File.ReadAllBytes(table_file)
            Dim ansi As Encoding = Encoding.GetEncoding(1252)
            Dim block_size As Integer = memo(6) * 256 + memo(7)
            Dim table As New DataTable("Table")
            Dim types As New List(Of Char)
            Dim offsets As New List(Of Integer)
            Dim lengths As New List(Of Integer)
            Dim pos As Integer = 32
            Do While dbf(pos) <> &HD
                table.Columns.Add(Encoding.ASCII.GetString(dbf, pos, 11).TrimEnd(Chr(0)))
                types.Add(Chr(dbf(pos + 11)))
                offsets.Add(BitConverter.ToInt32(dbf, pos + 12))
                lengths.Add(dbf(pos + 16))
                pos += 32
            Loop
            Dim start As Integer = BitConverter.ToUInt16(dbf, 8)
            Dim record_length As Integer = BitConverter.ToUInt16(dbf, 10)
            For r As Integer = 0 To BitConverter.ToInt32(dbf, 4) - 1
                Dim rec As Integer = start + r * record_length
                If dbf(rec) = Asc("*") Then Continue For
                Dim row As DataRow = table.NewRow()
                For i As Integer = 0 To types.Count - 1
                    If types(i) = "M"c Then
                        Dim block As Integer = BitConverter.ToInt32(dbf, rec + offsets(i))
                        If block = 0 Then
                            row(i) = ""
                        Else
                            Dim at As Integer = block * block_size
                            Dim length As Integer = ((memo(at + 4) * 256 + memo(at + 5)) * 256 + memo(at + 6)) * 256 + memo(at + 7)
                            row(i) = ansi.GetString(memo, at + 8, length)
                        End If
                    Else
                        row(i) = ansi.GetString(dbf, rec + offsets(i), lengths(i))
                    End If
                Next
                table.Rows.Add(row)
            Next
            Return table
        End Function
    End Class

    Public Class OleDbDataAdapter
        Public SelectCommand As OleDbCommand

        Public Function Fill(ByVal dataSet As DataSet) As Integer
            Dim table As DataTable = SelectCommand.ReadTable()
            ' The framework's Fill loads rows into an existing table named Table when the DataSet
            ' has one, but this stub always adds a new table, so a second Fill into the same
            ' DataSet throws.
            dataSet.Tables.Add(table)
            Return table.Rows.Count
        End Function
    End Class

    Public Class OleDbDataReader
        Private ReadOnly rows As DataRowCollection
        Private current As Integer = -1

        Friend Sub New(ByVal table As DataTable)
            rows = table.Rows
        End Sub

        Public Function Read() As Boolean
            current += 1
            Return current < rows.Count
        End Function

        ' The column is found by its name whatever its case.
        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return rows(current)(name)
            End Get
        End Property

        Public Sub Close()
        End Sub
    End Class

End Namespace
