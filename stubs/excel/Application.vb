' Stand-in for Excel, which these machines lack: a plain application, its workbooks and sheets,
' written from the calls that ExcelRun makes through late binding. It keeps every workbook in
' memory and writes what Excel would show to standard output (see Application.ScreenUpdating).
Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Interop.Excel

    ''' <summary>Base of every stand-in object: Registration lets the runtime release these as COM objects.</summary>
    Public MustInherit Class ExcelObject
    End Class

    <ProgId("Excel.Application")>
    Public Class Application
        Inherits ExcelObject

        Private updating As Boolean = True
        Friend ActiveWorkbook As Workbook

        Public Property Visible As Boolean
        Public Property WindowState As XlWindowState = XlWindowState.xlNormal
        Public Property DisplayAlerts As Boolean = True
        Public Property CutCopyMode As Object
        Public Property SheetsInNewWorkbook As Integer = 3
        Public ReadOnly Property Workbooks As Workbooks

        Public Sub New()
            Workbooks = New Workbooks(Me)
        End Sub

        ''' <summary>Setting it to True shows the chart sheets of every open workbook on standard output.</summary>
        Public Property ScreenUpdating As Boolean
            Get
                Return updating
            End Get
            Set(value As Boolean)
                updating = value
                If value Then
                    For Each book In Workbooks.Items
                        For Each sheet In book.All.OfType(Of Chart)()
                            sheet.Show(Console.Out)
                        Next
                    Next
                End If
            End Set
        End Property

        Public ReadOnly Property Charts As Sheets
            Get
                Return ActiveWorkbook.Charts
            End Get
        End Property

        Public Sub Quit()
            For Each book In Workbooks.Items.ToArray()
                book.Close(False)
            Next
        End Sub
    End Class

    Public Class Workbooks
        Inherits ExcelObject

        Private ReadOnly app As Application
        Friend ReadOnly Items As New List(Of Workbook)

        Friend Sub New(app As Application)
            Me.app = app
        End Sub

        Public Function Add() As Workbook
            Dim book As New Workbook(app)
            For i = 1 To app.SheetsInNewWorkbook
                book.Insert(New Worksheet(book), Nothing)
            Next
            book.Active = book.All(0)
            Return Opened(book)
        End Function

        ''' <summary>Opens a CSV file as Excel does: one worksheet named after the file.</summary>
        Public Function Open(Filename As String, Optional UpdateLinks As Object = Nothing, Optional [ReadOnly] As Object = Nothing) As Workbook
            Dim book As New Workbook(app)
            Dim sheet As New Worksheet(book, IO.Path.GetFileNameWithoutExtension(Filename))
            sheet.ReadCsv(Filename)
            book.Insert(sheet, Nothing)
            Return Opened(book)
        End Function

        Private Function Opened(book As Workbook) As Workbook
            Items.Add(book)
            app.ActiveWorkbook = book
            Return book
        End Function
    End Class

    Public Class Workbook
        Inherits ExcelObject

        Friend ReadOnly App As Application
        ''' <summary>Worksheets and chart sheets in tab order.</summary>
        Friend ReadOnly All As New List(Of Sheet)
        Friend Active As Sheet
        Friend Closed As Boolean
        Private ReadOnly made As New Dictionary(Of String, Integer)

        Public ReadOnly Property Sheets As Sheets
        Public ReadOnly Property Worksheets As Sheets
        Public ReadOnly Property Charts As Sheets

        Friend Sub New(app As Application)
            Me.App = app
            Sheets = New Sheets(Me, GetType(Sheet))
            Worksheets = New Sheets(Me, GetType(Worksheet))
            Charts = New Sheets(Me, GetType(Chart))
        End Sub

        ''' <summary>Excel's next default name: Sheet4 after three worksheets were made, Chart1, ...</summary>
        Friend Function NextName(kind As String) As String
            made(kind) = If(made.ContainsKey(kind), made(kind), 0) + 1
            Return kind & made(kind)
        End Function

        ''' <summary>Puts the sheet before another one (at the end when Nothing) and activates it.</summary>
        Friend Sub Insert(sheet As Sheet, before As Sheet)
            All.Insert(If(before Is Nothing, All.Count, All.IndexOf(before)), sheet)
            Active = sheet
        End Sub

        Public Sub Activate()
            If Closed Then Throw New COMException("The workbook has been closed.")
            App.ActiveWorkbook = Me
        End Sub

        Public Sub Close(Optional SaveChanges As Object = Nothing)
            Closed = True
            App.Workbooks.Items.Remove(Me)
            If App.ActiveWorkbook Is Me Then App.ActiveWorkbook = App.Workbooks.Items.LastOrDefault()
        End Sub
    End Class

    ''' <summary>The Sheets, Worksheets and Charts collections of a workbook.</summary>
    Public Class Sheets
        Inherits ExcelObject

        Private ReadOnly book As Workbook
        Private ReadOnly kind As Type

        Friend Sub New(book As Workbook, kind As Type)
            Me.book = book
            Me.kind = kind
        End Sub

        Private Function Members() As List(Of Sheet)
            Return book.All.Where(Function(s) kind.IsInstanceOfType(s)).ToList()
        End Function

        Default Public ReadOnly Property Item(Index As Integer) As Sheet
            Get
                Return Members()(Index - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Members().Count
            End Get
        End Property

        ''' <summary>A new chart sheet for Charts, else a new worksheet, before Before or the active sheet.</summary>
        Public Function Add(Optional Before As Object = Nothing) As Sheet
            Dim sheet As Sheet = If(kind Is GetType(Chart), New Chart(book), CType(New Worksheet(book), Sheet))
            book.Insert(sheet, If(Before, book.Active))
            Return sheet
        End Function
    End Class

    Public MustInherit Class Sheet
        Inherits ExcelObject

        Friend ReadOnly Book As Workbook
        Private sheetName As String

        Protected Sub New(book As Workbook, name As String)
            Me.Book = book
            sheetName = name
        End Sub

        ''' <summary>A rename while the screen updates shows on standard output.</summary>
        Public Property Name As String
            Get
                Return sheetName
            End Get
            Set(value As String)
                If Book.App.ScreenUpdating Then Console.WriteLine("Excel: sheet {0} renamed {1}", sheetName, value)
                sheetName = value
            End Set
        End Property

        Public Sub Activate()
            If Book.Closed OrElse Not Book.All.Contains(Me) Then Throw New COMException("The sheet no longer exists.")
            Book.Active = Me
        End Sub

        Public Sub Delete()
            Book.All.Remove(Me)
            If Book.Active Is Me Then Book.Active = Book.All.FirstOrDefault()
        End Sub
    End Class

End Namespace
