' Stand-in for Excel's object model (Microsoft.Office.Interop.Excel), which cannot be had here:
' an in-memory application, workbooks, sheets and cells, with only the members JSSheet calls.
' Host-side members (EditingCell, UsedCells, Address, FillColor, a settable ProtectStructure) are
' for the example and the tests.
Imports System.IO
Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Interop.Excel

    Public Enum XlMousePointer
        xlDefault = -4143
        xlWait = 2
    End Enum

    Public Enum XlPageOrientation
        xlPortrait = 1
        xlLandscape = 2
    End Enum

    Public Class _Application
        Private _interactive As Boolean = True

        Public ReadOnly Property Workbooks As New Workbooks(Me)
        Public Property StatusBar As Object = False
        Public Property DisplayAlerts As Boolean = True
        Public Property ScreenUpdating As Boolean = True
        Public Property EditDirectlyInCell As Boolean = True
        Public Property Cursor As XlMousePointer = XlMousePointer.xlDefault
        Public ReadOnly Property ActiveWindow As New Window
        Public Property Top As Double = 0
        Public Property Left As Double = 0
        Public Property Height As Double = 600
        Public Property Width As Double = 800

        ' Host side: True while the user is editing a cell.
        Public Property EditingCell As Boolean

        Public Property Interactive As Boolean
            Get
                Return _interactive
            End Get
            Set(value As Boolean)
                If EditingCell Then Throw New COMException("Exception from HRESULT: 0x800AC472")
                _interactive = value
            End Set
        End Property

        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return Workbooks.Active
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Object
            Get
                Return ActiveWorkbook?.ActiveSheet
            End Get
        End Property

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return ActiveWorkbook.Worksheets
            End Get
        End Property

        Public Function InchesToPoints(inches As Double) As Double
            Return inches * 72
        End Function

        ''' <summary>
        ''' Goto here only throws while EditingCell is set and otherwise does nothing, unlike Excel,
        ''' whose Application.Goto selects the given range and scrolls the window to it.
        ''' </summary>
        Public Sub [Goto](reference As Object)
            If EditingCell Then Throw New COMException("Exception from HRESULT: 0x800AC472")
        End Sub

        ''' <summary>
        ''' Evaluate here only treats its argument as a cell address on the active sheet, unlike
        ''' Excel, which evaluates any formula or defined name given as text.
        ''' </summary>
        Public Function Evaluate(name As Object) As Object
            Return ActiveWorkbook.ActiveSheet.Range(CStr(name))
        End Function

        ''' <summary>
        ''' Quit here only empties the workbook list, unlike Excel, which closes the application.
        ''' </summary>
        Public Sub Quit()
            Workbooks.Clear()
        End Sub
    End Class

    Public Class Application
        Inherits _Application
    End Class

    Public Class Window
        Public Property Zoom As Object = 100
    End Class

    Public Class Workbooks
        Inherits List(Of Workbook)
        Private ReadOnly _app As _Application
        Friend Active As Workbook

        Friend Sub New(app As _Application)
            _app = app
        End Sub

        Public Overloads Function Add() As Workbook
            Active = New Workbook(_app)
            MyBase.Add(Active)
            Return Active
        End Function
    End Class

    Public Class Workbook
        Public ReadOnly Property Application As _Application
        Public ReadOnly Property Worksheets As Sheets
        ' While True, sheets cannot be deleted.
        Public Property ProtectStructure As Boolean

        Friend Sub New(app As _Application)
            Application = app
            Worksheets = New Sheets(Me)
            Worksheets.Add()
        End Sub

        Public ReadOnly Property Sheets As Sheets
            Get
                Return Worksheets
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Object
            Get
                Return Worksheets.Active
            End Get
        End Property

        ' Writes every sheet's cells to the file as text, one "sheet!address<TAB>value" line each.
        Public Sub SaveAs(filename As Object)
            Using writer As New StreamWriter(CStr(filename))
                For Each sheet As Worksheet In Worksheets
                    For Each cell In sheet.UsedCells()
                        writer.WriteLine(sheet.Name & "!" & cell.Address & vbTab & CStr(cell.Value))
                    Next
                Next
            End Using
        End Sub

        Public Sub Close()
            Application.Workbooks.Remove(Me)
        End Sub
    End Class

    Public Class Sheets
        Implements IEnumerable
        Private ReadOnly _book As Workbook
        Private _created As Integer
        Friend ReadOnly Items As New List(Of Worksheet)
        Friend Active As Worksheet

        Friend Sub New(book As Workbook)
            _book = book
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Object) As Object
            Get
                ' A sheet name that is not in the workbook gives Nothing here, unlike Excel, which
                ' raises a subscript-out-of-range error.
                If TypeOf index Is String Then Return Items.Find(Function(s) s.Name = CStr(index))
                Return Items(CInt(index) - 1)
            End Get
        End Property

        ' As Excel does: the new sheet goes before the active sheet and becomes active.
        Public Function Add() As Object
            _created += 1
            Dim sheet As New Worksheet(Me, "Sheet" & _created)
            Items.Insert(If(Active Is Nothing, 0, Items.IndexOf(Active)), sheet)
            Active = sheet
            Return sheet
        End Function

        Friend Sub Remove(sheet As Worksheet)
            If Items.Count = 1 Then Throw New COMException("A workbook must contain at least one visible worksheet.")
            If _book.ProtectStructure Then Throw New COMException("The workbook's structure is protected.")
            Dim index = Items.IndexOf(sheet)
            Items.Remove(sheet)
            If Active Is sheet Then Active = Items(Math.Min(index, Items.Count - 1))
        End Sub
    End Class

    Public Class Worksheet
        Private ReadOnly _sheets As Sheets
        Private _name As String
        Friend ReadOnly Cells As New Dictionary(Of String, Range)

        ' As Excel does, a name that another sheet of the workbook has is refused.
        Public Property Name As String
            Get
                Return _name
            End Get
            Set(value As String)
                ' Only the duplicate check is made here. Excel also refuses blank names, names
                ' longer than 31 characters and names that contain any of : \ / ? * [ ].
                If _sheets.Items.Exists(Function(s) s IsNot Me AndAlso String.Equals(s.Name, value, StringComparison.OrdinalIgnoreCase)) Then Throw New COMException("The sheet name " & value & " is already in use.")
                _name = value
            End Set
        End Property
        Public ReadOnly Property PageSetup As New PageSetup
        Public Property DisplayPageBreaks As Boolean = True

        Friend Sub New(sheets As Sheets, name As String)
            _sheets = sheets
            Me.Name = name
        End Sub

        ' A single cell such as "C3"; the cell exists from the first time it is asked for.
        Public ReadOnly Property Range(address As String) As Range
            Get
                address = address.Replace("$", "").ToUpperInvariant()
                If Not Cells.ContainsKey(address) Then Cells(address) = New Range(Me, address)
                Return Cells(address)
            End Get
        End Property

        Public ReadOnly Property UsedRange As Range
            Get
                Return New Range(Me, Nothing)
            End Get
        End Property

        ''' <summary>
        ''' Delete here never asks and ignores DisplayAlerts, unlike Excel, which asks for
        ''' confirmation while DisplayAlerts is True.
        ''' </summary>
        Public Sub Delete()
            _sheets.Remove(Me)
        End Sub

        Public Sub Activate()
            _sheets.Active = Me
        End Sub

        ' Host side: the cells with a value or a fill, by row, then column.
        Public Function UsedCells() As List(Of Range)
            Return Cells.Values.Where(Function(c) c.Value IsNot Nothing OrElse c.Interior.Color IsNot Nothing) _
                .OrderBy(Function(c) c.Row).ThenBy(Function(c) c.Column.Length).ThenBy(Function(c) c.Column).ToList()
        End Function
    End Class

    Public Class Range
        Private ReadOnly _sheet As Worksheet
        Private _value As Object

        Public ReadOnly Property Address As String
        Public Property NumberFormat As Object = "General"
        Public Property Interior As New Interior
        Public Property Font As New Font

        Friend Sub New(sheet As Worksheet, address As String)
            _sheet = sheet
            Me.Address = address
        End Sub

        Public Property Value As Object
            Get
                Return _value
            End Get
            Set(value As Object)
                _value = If(TypeOf value Is String AndAlso CStr(value) = "", Nothing, value)
            End Set
        End Property

        ' Clears the cell, or every cell of the sheet for its UsedRange.
        Public Sub Clear()
            If Address Is Nothing Then
                _sheet.Cells.Clear()
            Else
                _sheet.Cells.Remove(Address)
            End If
        End Sub

        Friend ReadOnly Property Column As String
            Get
                Return Address.TrimEnd("0123456789".ToCharArray())
            End Get
        End Property

        Friend ReadOnly Property Row As Integer
            Get
                Return CInt(Address.Substring(Column.Length))
            End Get
        End Property
    End Class

    Public Class Interior
        Public Property Color As Object
    End Class

    Public Class Font
        Public Property Bold As Object = False
        Public Property Size As Object = 11
    End Class

    Public Class PageSetup
        Public Property Orientation As XlPageOrientation = XlPageOrientation.xlPortrait
        Public Property TopMargin As Double
        Public Property BottomMargin As Double
        Public Property LeftMargin As Double
        Public Property RightMargin As Double
        Public Property HeaderMargin As Double
        Public Property FooterMargin As Double
        Public Property Zoom As Object = 100
        Public Property CenterHorizontally As Boolean
        Public Property PrintTitleColumns As String
        Public Property CenterFooter As String
        Public Property RightHeader As String
        Public Property CenterHeader As String
    End Class

End Namespace
