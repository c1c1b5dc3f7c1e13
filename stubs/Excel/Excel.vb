' Stand-in for Excel's automation server (a whole host program that can't be had here): the
' members the main window's Excel export calls late-bound, named as Excel's object model names
' them. CreateObject finds the application class by its ProgId. Workbooks keep their sheets'
' names and cell values, and SaveAs writes them as an XML Spreadsheet 2003 file. Formatting is
' accepted and not written.
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports <xmlns="urn:schemas-microsoft-com:office:spreadsheet">
Imports <xmlns:ss="urn:schemas-microsoft-com:office:spreadsheet">

Namespace Excel
    <ProgId("Excel.Application")>
    Public Class Application
        Public ReadOnly Property Workbooks As New Workbooks()

        Public Sub Quit()
        End Sub
    End Class

    Public Class Workbooks
        Public Function Add() As Workbook
            Return New Workbook()
        End Function
    End Class

    Public Class Workbook
        Public ReadOnly Property Worksheets As New Sheets()

        Public Sub New()
            Worksheets.Add()
        End Sub

        ''' <summary>The sheets, or with an index from 1 the sheet at that place.</summary>
        Public ReadOnly Property Sheets(Optional ByVal index As Integer = 0) As Object
            Get
                If index = 0 Then Return Worksheets
                Return Worksheets.Items(index - 1)
            End Get
        End Property

        Public Sub SaveAs(ByVal Filename As String)
            Dim book As XDocument =
                <?xml version="1.0" encoding="utf-8"?>
                <?mso-application progid="Excel.Sheet"?>
                <Workbook>
                    <%= From sheet In Worksheets.Items Select
                        <Worksheet ss:Name=<%= sheet.Name %>>
                            <Table>
                                <%= From row In sheet.Values Select
                                    <Row ss:Index=<%= row.Key %>>
                                        <%= From cell In row.Value Select
                                            <Cell ss:Index=<%= cell.Key %>><Data ss:Type="String"><%= CStr(cell.Value) %></Data></Cell> %>
                                    </Row> %>
                            </Table>
                        </Worksheet> %>
                </Workbook>
            book.Save(Filename)
        End Sub

        Public Sub Close()
        End Sub
    End Class

    Public Class Sheets
        Friend ReadOnly Items As New List(Of Worksheet)()

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Public Function Add() As Worksheet
            Dim sheet As New Worksheet(Me) With {.Name = "Sheet" & (Items.Count + 1)}
            Items.Add(sheet)
            Return sheet
        End Function
    End Class

    Public Class Worksheet
        Private ReadOnly owner As Sheets
        ''' <summary>Cell values by row, then by column, both from 1.</summary>
        Friend ReadOnly Values As New SortedDictionary(Of Integer, SortedDictionary(Of Integer, Object))()

        Friend Sub New(ByVal owner As Sheets)
            Me.owner = owner
        End Sub

        Public Property Name As String

        ''' <summary>The cell at (row, column), or without them every cell of the sheet; set, the cell's value.</summary>
        Public Property Cells(Optional ByVal row As Integer = 0, Optional ByVal column As Integer = 0) As Object
            Get
                If row = 0 Then Return New Range(Me, 1, 1, 1048576, 16384)
                Return New Range(Me, row, column, 1, 1)
            End Get
            Set(ByVal value As Object)
                If Not Values.ContainsKey(row) Then Values(row) = New SortedDictionary(Of Integer, Object)()
                Values(row)(column) = value
            End Set
        End Property

        ''' <summary>The cells of an A1-style address, one cell ("A3") or a block ("B1:C1").</summary>
        Public ReadOnly Property Range(ByVal address As String) As Range
            Get
                Dim corners As String() = address.Split(":"c)
                Dim first As Integer() = ParseCell(corners(0))
                Dim last As Integer() = ParseCell(corners(corners.Length - 1))
                Return New Range(Me, first(0), first(1), last(0) - first(0) + 1, last(1) - first(1) + 1)
            End Get
        End Property

        Private Shared Function ParseCell(ByVal address As String) As Integer()
            Dim column As Integer = 0
            Dim i As Integer = 0
            Do While Char.IsLetter(address(i))
                column = column * 26 + AscW(Char.ToUpperInvariant(address(i))) - AscW("A"c) + 1
                i += 1
            Loop
            Return {CInt(address.Substring(i)), column}
        End Function

        Public Sub Delete()
            owner.Items.Remove(Me)
        End Sub
    End Class

    Public Class Range
        Private ReadOnly sheet As Worksheet
        Private ReadOnly row, column, rowCount, columnCount As Integer

        Friend Sub New(ByVal sheet As Worksheet, ByVal row As Integer, ByVal column As Integer, ByVal rowCount As Integer, ByVal columnCount As Integer)
            Me.sheet = sheet : Me.row = row : Me.column = column : Me.rowCount = rowCount : Me.columnCount = columnCount
        End Sub

        Public ReadOnly Property Font As New Font()
        Public Property HorizontalAlignment As Integer
        Public Property MergeCells As Boolean

        ''' <summary>As in Excel, a size under one is an error.</summary>
        Public ReadOnly Property Resize(ByVal RowSize As Integer, ByVal ColumnSize As Integer) As Range
            Get
                If RowSize < 1 OrElse ColumnSize < 1 Then Throw New COMException("Application-defined or object-defined error")
                Return New Range(sheet, row, column, RowSize, ColumnSize)
            End Get
        End Property

        Public ReadOnly Property EntireColumn As Range
            Get
                Return New Range(sheet, 1, column, 1048576, columnCount)
            End Get
        End Property

        ''' <summary>Fills the range from its first cell with a block of values (rows, columns).</summary>
        Public WriteOnly Property Value As Object(,)
            Set(ByVal block As Object(,))
                For r As Integer = 0 To Math.Min(block.GetLength(0), rowCount) - 1
                    For c As Integer = 0 To Math.Min(block.GetLength(1), columnCount) - 1
                        sheet.Cells(row + r, column + c) = block(r, c)
                    Next
                Next
            End Set
        End Property

        Public Sub AutoFit()
        End Sub
    End Class

    Public Class Font
        Public Property Bold As Boolean
        Public Property Size As Integer
    End Class
End Namespace
