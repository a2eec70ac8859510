' Stand-in for CentralCompumate.Net's Recordset (the point of sale's result set and SQL column
' list). Open reads through the SQLite stand-in Connection; Add/Insert/Update build the SQL text
' the library sends; GetString/SetXMLDecompress read back what the data service sends: a DataTable
' written as XML with its schema, gzip-compressed, as bytes (stubs/DranolixServico writes it).
Imports System.Globalization
Imports System.IO
Imports System.IO.Compression

Namespace CentralCompumate.Net

    Public Class Recordset
        ''' <summary>How Add writes a value: the numbers are the ones callers pass as plain integers.</summary>
        Public Enum TP
            Numerico = 0   ' a number, with a period for decimals
            tpFUNCAO = 1   ' unquoted as given: an expression such as getdate(), or an integer
            Campo = 2      ' text, quoted
            tpTEXTO = 2
            Dt = 3         ' a date (Date or text in the current culture), written yyyy-MM-dd HH:mm:ss
            Nenhum = 4     ' left out of Insert and Update
        End Enum

        Private fCampos As New List(Of KeyValuePair(Of String, String))
        Private fDataTable As New DataTable
        Private fEOF As Boolean = True

        Public Property DataTable As DataTable
            Get
                Return fDataTable
            End Get
            Set(value As DataTable)
                fDataTable = value
                fEOF = value Is Nothing OrElse value.Rows.Count = 0
            End Set
        End Property

        ''' <summary>True when there is no current row.</summary>
        Public Property EOF As Boolean
            Get
                Return fEOF OrElse fDataTable Is Nothing OrElse fDataTable.Rows.Count = 0
            End Get
            Set(value As Boolean)
                fEOF = value
            End Set
        End Property

        Public Sub Open(ByVal byConexao As Connection, ByVal bySql As String)
            Dim lTabela As New DataTable
            SyncLock byConexao.fTrava
                Using lCmd = byConexao.Comando(bySql, Nothing)
                    Using lLeitor = lCmd.ExecuteReader()
                        lTabela.Load(lLeitor)
                    End Using
                End Using
            End SyncLock
            DataTable = lTabela
        End Sub

        ''' <summary>The value of a column in the current row (DBNull when null).</summary>
        Public Function Fields(ByVal byNome As String) As Object
            If EOF Then Throw New InvalidOperationException("Não há registro atual (EOF).")
            Return fDataTable.Rows(0)(byNome)
        End Function

        Public Sub Close()
            DataTable = New DataTable
        End Sub

        ''' <summary>The bytes the service sent, as text for SetXMLDecompress (Base64).</summary>
        Public Function GetString(ByVal byBytes As Byte()) As String
            Return Convert.ToBase64String(byBytes)
        End Function

        ''' <summary>Loads the result set from GetString's text: gzip of the DataTable XML with schema.</summary>
        Public Sub SetXMLDecompress(ByVal byTexto As String)
            Dim lDs As New DataSet
            Using lGz As New GZipStream(New MemoryStream(Convert.FromBase64String(byTexto)), CompressionMode.Decompress)
                lDs.ReadXml(lGz, XmlReadMode.ReadSchema)
            End Using
            Dim lTabela As DataTable = IIf(lDs.Tables.Count > 0, lDs.Tables(0), New DataTable)
            lDs.Tables.Remove(lTabela)
            DataTable = lTabela
        End Sub

        Public Sub Clear()
            fCampos.Clear()
        End Sub

        ''' <summary>One column for Insert/Update; a text value that starts with "@" stays a parameter name.</summary>
        Public Sub Add(ByVal byNome As String, ByVal byValor As Object, ByVal byTipo As TP)
            If byTipo = TP.Nenhum Then Exit Sub
            Dim lTexto As String
            If byValor Is Nothing OrElse IsDBNull(byValor) Then
                lTexto = "NULL"
            ElseIf byTipo = TP.Campo Then
                lTexto = CStr(byValor)
                If Not lTexto.StartsWith("@") Then lTexto = "'" & lTexto.Replace("'", "''") & "'"
            ElseIf byTipo = TP.Dt Then
                If TypeOf byValor Is String AndAlso Trim(byValor) = "" Then
                    lTexto = "NULL"
                Else
                    lTexto = "'" & CDate(byValor).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & "'"
                End If
            ElseIf TypeOf byValor Is Boolean Then
                lTexto = IIf(byValor, "1", "0")
            Else
                lTexto = Convert.ToString(byValor, CultureInfo.InvariantCulture)
            End If
            fCampos.Add(New KeyValuePair(Of String, String)(byNome, lTexto))
        End Sub

        ''' <summary>
        ''' "(columns) VALUES (values)" for "INSERT INTO table". byLimpar True empties the column
        ''' list afterwards; False keeps it for another statement.
        ''' </summary>
        Public Function Insert(ByVal byLimpar As Boolean) As String
            Insert = "(" & String.Join(", ", fCampos.Select(Function(c) c.Key)) & ") VALUES (" & String.Join(", ", fCampos.Select(Function(c) c.Value)) & ")"
            If byLimpar Then Clear()
        End Function

        ''' <summary>
        ''' "SET a = ..., b = ..." for "UPDATE table". byLimpar True empties the column list
        ''' afterwards; False keeps it for another statement.
        ''' </summary>
        Public Function Update(ByVal byLimpar As Boolean) As String
            Update = "SET " & String.Join(", ", fCampos.Select(Function(c) c.Key & " = " & c.Value))
            If byLimpar Then Clear()
        End Function
    End Class

End Namespace
