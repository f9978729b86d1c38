' Stand-in for System.Data.OleDb: Mono's OleDbConnection throws NotImplementedException and the
' Jet engine (*.mdb) exists only on Windows. Only the members the form calls; the work is handed
' on to SQLite through Mono.Data.Sqlite. The database file named by "Data Source" in the
' connection string must exist, as for Jet; "?" placeholders bind by position, and opening a
' connection that is still open throws, as in OLE DB.
Imports System.IO
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Public Property ConnectionString As String = ""
        Friend Verbindung As SqliteConnection

        Public Sub Open()
            If Verbindung IsNot Nothing Then Throw New InvalidOperationException("The connection was not closed. The connection's current state is open.")
            Dim Datei As String = ""
            For Each Teil As String In ConnectionString.Split(";"c)
                Dim Paar() As String = Teil.Split("="c)
                If Paar.Length = 2 AndAlso Paar(0).Trim().Equals("Data Source", StringComparison.OrdinalIgnoreCase) Then Datei = Paar(1).Trim()
            Next
            If Not File.Exists(Datei) Then Throw New FileNotFoundException("Could not find file '" & Datei & "'.", Datei)
            Verbindung = New SqliteConnection("Data Source=" & Datei)
            Verbindung.Open()
        End Sub

        Public Sub Close()
            If Verbindung IsNot Nothing Then Verbindung.Close()
            Verbindung = Nothing
        End Sub
    End Class

    Public Class OleDbParameterCollection
        Friend ReadOnly Werte As New List(Of Object)

        Public Sub Clear()
            Werte.Clear()
        End Sub

        ''' <summary>
        ''' The name is not used: values bind to the "?" placeholders in the order they were added.
        ''' </summary>
        Public Sub AddWithValue(ByVal parameterName As String, ByVal value As Object)
            Werte.Add(value)
        End Sub
    End Class

    Public Class OleDbCommand
        Public Property Connection As OleDbConnection
        Public Property CommandText As String
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Private Function Befehl() As SqliteCommand
            Dim b As New SqliteCommand(CommandText, Connection.Verbindung)
            For Each Wert As Object In Parameters.Werte
                b.Parameters.Add(New SqliteParameter With {.Value = Wert})
            Next
            Return b
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(Befehl().ExecuteReader())
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return Befehl().ExecuteNonQuery()
        End Function
    End Class

    Public Class OleDbDataReader
        Private ReadOnly Leser As SqliteDataReader

        Friend Sub New(ByVal Leser As SqliteDataReader)
            Me.Leser = Leser
        End Sub

        Public Function Read() As Boolean
            Return Leser.Read()
        End Function

        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return Leser(name)
            End Get
        End Property

        Public Sub Close()
            Leser.Close()
        End Sub
    End Class

End Namespace
