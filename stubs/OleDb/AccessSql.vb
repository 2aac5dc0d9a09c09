' Part of the Jet stand-in (see OleDbConnection.vb): turns the Access SQL that 001 and 003 send
' into SQLite's dialect, and no more.
Imports System.Text
Imports System.Text.RegularExpressions

Friend Module AccessSql

    Private ReadOnly Replacements As String(,) = {
        {"\]!\[", "].["},
        {"=\s*Yes\b", "=1"},
        {"(?<col>\[\w+\]\.\[\w+\])(?<close>\)?)\s*(?<op><=|>=|<>|<|>|=)\s*#(?<day>\d{4}-\d{2}-\d{2})#", "julianday(${col})${close} ${op} julianday('${day}')"},
        {"\+", "||"},
        {"\bLong\s+NOT\s+NULL\s+IDENTITY\(1,1\)\s+PRIMARY\s+KEY", "INTEGER PRIMARY KEY AUTOINCREMENT NOT NULL"},
        {"\bLongText\b", "TEXT"},
        {"\bbit\b", "bit NOT NULL DEFAULT 0"}}

    ''' <summary>
    ''' Translates outside string literals only. A #date# is midnight of that day, compared with the
    ''' stored date and time whatever text form SQLite holds it in, as Jet compares date values. A
    ''' Yes/No (bit) column is never null and defaults to No, as in Jet. An ALTER TABLE adding
    ''' several columns becomes one statement a column.
    ''' </summary>
    Friend Function ToSqlite(ByVal sql As String) As String
        Dim result As New StringBuilder
        For Each part As String In Regex.Split(sql, "('(?:[^']|'')*')")
            If Not part.StartsWith("'") Then
                For i As Integer = 0 To Replacements.GetUpperBound(0)
                    part = Regex.Replace(part, Replacements(i, 0), Replacements(i, 1), RegexOptions.IgnoreCase)
                Next
            End If
            result.Append(part)
        Next
        Dim alter As Match = Regex.Match(result.ToString, "^\s*ALTER\s+TABLE\s+(\S+)\s+ADD\s+COLUMN\s+(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If alter.Success Then
            Return String.Join("; ", alter.Groups(2).Value.Split(","c).Select(Function(column) String.Format("ALTER TABLE {0} ADD COLUMN {1}", alter.Groups(1).Value, column.Trim())))
        End If
        Return result.ToString
    End Function
End Module
