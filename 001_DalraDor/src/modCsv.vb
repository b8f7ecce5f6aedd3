Imports System.IO

Module modCsv

    Public Sub WriteCsv(ByVal strFileName As String, ByVal blnIncludeHeader As Boolean, ByVal dtTable As DataTable)

        Dim i As Integer

        Dim listLine As New List(Of String)

        ' An existing file is overwritten.
        Using swCsvOutput As New StreamWriter(strFileName, False)

            If blnIncludeHeader Then
                'create line for header
                For i = 0 To dtTable.Columns.Count - 1 Step 1
                    listLine.Add(dtTable.Columns(i).ColumnName.ToString)
                Next

                WriteCsvLine(swCsvOutput, listLine)
            End If

            For Each cRow As DataRow In dtTable.Rows
                ' The list still holds the header names, so it must be cleared before each row.
                listLine.Clear()

                For i = 0 To dtTable.Columns.Count - 1 Step 1
                    ' A DBNull value converts to an empty string, so nulls are written as empty
                    ' fields.
                    listLine.Add(cRow.Item(i).ToString)
                Next

                WriteCsvLine(swCsvOutput, listLine)
            Next

        End Using

    End Sub

    Public Sub WriteTab(ByVal strFileName As String, ByVal blnIncludeHeader As Boolean, ByVal dtTable As DataTable)

        Dim i As Integer

        Dim listLine As New List(Of String)

        Using swCsvOutput As New StreamWriter(strFileName, False)

            If blnIncludeHeader Then
                'create line for header
                For i = 0 To dtTable.Columns.Count - 1 Step 1
                    listLine.Add(dtTable.Columns(i).ColumnName.ToString)
                Next

                WriteTabLine(swCsvOutput, listLine)
            End If

            For Each cRow As DataRow In dtTable.Rows
                listLine.Clear()

                For i = 0 To dtTable.Columns.Count - 1 Step 1
                    listLine.Add(cRow.Item(i).ToString)
                Next

                WriteTabLine(swCsvOutput, listLine)
            Next

        End Using

    End Sub

    Public Sub WriteCsvLine(ByRef swCsvOutput As StreamWriter, ByVal lstEntries As List(Of String))

        Dim strLine As String = ""

        Dim blnFirstEntry As Boolean = True

        For Each strEntry In lstEntries
            strLine = strLine & If(blnFirstEntry, "", ",") & EscapeCsvEntry(strEntry)
            blnFirstEntry = False
        Next

        swCsvOutput.WriteLine(strLine)

    End Sub

    Public Sub WriteTabLine(ByRef swCsvOutput As StreamWriter, ByVal lstEntries As List(Of String))

        Dim strLine As String = ""

        Dim blnFirstEntry As Boolean = True
        For Each strEntry In lstEntries
            strLine = strLine & If(blnFirstEntry, "", vbTab) & EscapeTabEntry(strEntry)
            blnFirstEntry = False
        Next

        swCsvOutput.WriteLine(strLine)

    End Sub



    ''' <summary>
    ''' Wraps a field in quotes when it holds a quote, CR, LF or comma, and doubles any embedded
    ''' quotes. For example, a"b becomes "a""b" and a,b becomes "a,b".
    ''' </summary>
    Private Function EscapeCsvEntry(ByVal strData As String) As String

        Dim blnEscapeWithQuotes As Boolean = False
        Dim strReturn As String = strData

        'Replace all quotes with double quotes and ensure escaped
        If strData.Contains(ControlChars.Quote) = True Or _
            strData.Contains(ControlChars.Cr) = True Or _
            strData.Contains(ControlChars.Lf) = True _
        Then
            blnEscapeWithQuotes = True
            strReturn = strReturn.Replace(ControlChars.Quote, ControlChars.Quote & ControlChars.Quote)
        End If

        'if the string contains a comma, escape the string
        If strData.Contains(",") = True Then
            blnEscapeWithQuotes = True
        End If

        If blnEscapeWithQuotes Then
            strReturn = ControlChars.Quote & strReturn & ControlChars.Quote
        End If

        Return strReturn

    End Function

    ''' <summary>
    ''' Tabs are removed rather than escaped, so that text is lost in the output.
    ''' </summary>
    Private Function EscapeTabEntry(ByVal strData As String) As String

        'remove all tabs from the entry
        Return strData.Replace(vbTab, "")

    End Function

    Public Function ReadCsv(sStream As Stream, blnContainsHeader As Boolean) As DataTable

        Dim sr = New StreamReader(sStream)

        Dim dtReturn As New DataTable("table")

        Dim lstColumnName As List(Of String)

        If blnContainsHeader Then
            'first line is the header
            ' An empty stream has no line at all, and reads as an empty header.
            Dim strLine As String = If(sr.ReadLine(), "")
            lstColumnName = ParseCsvLine(strLine)

            For Each cColumn As String In lstColumnName
                ' Duplicate header names make Columns.Add throw.
                dtReturn.Columns.Add(New DataColumn(cColumn))
            Next cColumn

        Else
            lstColumnName = New List(Of String)
        End If

        While Not sr.EndOfStream

            'Get next line and parse
            Dim strLine As String = sr.ReadLine()
            ' While a quote is open the field goes on over the line break, as WriteCsv writes it.
            While strLine.Split(ControlChars.Quote).Length Mod 2 = 0 AndAlso Not sr.EndOfStream
                strLine &= vbCrLf & sr.ReadLine()
            End While
            ' Blank lines are skipped and add no row.
            If strLine.Length > 0 Then
                Dim lstCurrentLine As List(Of String) = ParseCsvLine(strLine)

                'if there's more fields on this line, add columns for them
                If lstCurrentLine.Count > lstColumnName.Count Then
                    For i As Integer = lstColumnName.Count To lstCurrentLine.Count - 1
                        lstColumnName.Add("Field" & (i + 1))
                        dtReturn.Columns.Add(New DataColumn("Field" & (i + 1)))
                    Next
                End If

                'Add this row
                dtReturn.Rows.Add(lstCurrentLine.ToArray)
            End If

        End While

        Return dtReturn
    End Function

    ''' <summary>
    ''' Splits one line into fields. A comma ends a field only outside quotes; a doubled quote
    ''' toggles the quote flag twice, so it never ends the quoted field early.
    ''' </summary>
    Private Function ParseCsvLine(ByVal strLine As String) As List(Of String)

        Dim strValue As String = ""
        Dim lstReturn As New List(Of String)

        Dim achsLine As Char() = strLine.ToCharArray

        Dim blnInQuote As Boolean

        For Each chCurrentChar As Char In achsLine
            'first, track if we're currently in quotes

            If chCurrentChar = "," And Not blnInQuote Then
                'we've hit the end of this value
                If strValue.StartsWith(ControlChars.Quote) And strValue.EndsWith(ControlChars.Quote) And strValue.Length >= 2 Then
                    'if there are quotes, remove them and handle embeded quotes
                    strValue = strValue.Substring(1, strValue.Length - 2)
                    strValue = strValue.Replace(ControlChars.Quote & ControlChars.Quote, ControlChars.Quote)
                Else
                    'no quotes, just trim
                    strValue = strValue.Trim
                End If
                lstReturn.Add(strValue)
                strValue = ""
            Else
                If chCurrentChar = ControlChars.Quote Then
                    'toggle if the current char is a quote
                    blnInQuote = Not blnInQuote
                End If
                strValue &= chCurrentChar
            End If
        Next

        If strValue.StartsWith(ControlChars.Quote) And strValue.EndsWith(ControlChars.Quote) And strValue.Length >= 2 Then
            'if there are quotes, remove them and handle embeded quotes
            strValue = strValue.Substring(1, strValue.Length - 2)
            strValue = strValue.Replace(ControlChars.Quote & ControlChars.Quote, ControlChars.Quote)
        Else
            'no quotes, just trim
            strValue = strValue.Trim
        End If

        ' The last field is always added, so "a," yields two fields and an empty line yields one
        ' empty field.
        lstReturn.Add(strValue)

        Return lstReturn
    End Function

End Module
