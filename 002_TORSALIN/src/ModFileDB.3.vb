Imports System.Collections.Concurrent
Imports System.Data.SQLite

Partial Public Module ModFileDB

    ''' <summary>
    ''' Verifica se una tabella esiste nel database SQLite.
    ''' </summary>
    ''' <param name="nomeTabella">Nome della tabella da controllare.</param>
    ''' <returns>True se la tabella esiste, False altrimenti.</returns>
    Private Function EsisteTabella(nomeTabella As String) As Boolean
        ' Filtering sqlite_master on type 'table' ignores views and indexes with the same name.
        Dim sql As String = "SELECT COUNT(*) FROM sqlite_master WHERE type='table' AND name=@nome"
        ' Uses the shared module connection, which must already be open.
        Using cmd As New SQLiteCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@nome", nomeTabella)
            Dim count As Integer = Convert.ToInt32(cmd.ExecuteScalar())
            Return count > 0
        End Using
    End Function

    ''' <summary>
    ''' Recupera l’ID in modo sicuro dal DataReader, gestendo errori.
    ''' </summary>
    ''' <param name="reader">Riga corrente del DataReader.</param>
    ''' <returns>ID come stringa sicura.</returns>
    Private Function SafeID(reader As SQLiteDataReader) As String
        Try
            Return reader("ID").ToString()
        Catch
            ' Any failure while reading the column, such as a result without an ID column, returns
            ' "?" instead of throwing.
            Return "?"
        End Try
    End Function

End Module
