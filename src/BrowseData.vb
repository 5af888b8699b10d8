Option Explicit On 
Option Strict On

Imports System.Data.SqlTypes
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient

Partial Public Class BrowseData
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub
    ''' <summary>
    ''' Only Tables(0) is shown, so the data set needs at least one table; tableName only sets the
    ''' caption.
    ''' </summary>
    Public Sub New(ByVal dataSet As DataSet, _
            ByVal tableName As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.Text = tableName

        ' Add a DataGridTableStyle to this dynamic code.
        Dim tableStyle As New DataGridTableStyle()
        tableStyle.MappingName = dataSet.Tables(0).TableName

        ' Add this table style to the table's list of styles.
        DataGrid1.TableStyles.Clear()
        ' The style must match the table name and be added before binding, so binding fills its
        ' column styles for AutoSizeColumns.
        DataGrid1.TableStyles.Add(tableStyle)

        ' Bind the DataGrid to the DataTable.
        DataGrid1.DataSource = dataSet.Tables(0)

        ' Automatically size the columns.
        AutoSizeColumns(DataGrid1)

    End Sub

    'To use this, pass in the name of the DataGrid to resize and call
    'AutoSizeColumns(NameOfDataGrid)
    Public Sub AutoSizeColumns(ByRef dataGrid As DataGrid)
        Dim g As Graphics = Graphics.FromHwnd(dataGrid.Handle)
        Dim currentColumn As Integer
        ' Only the first 100 rows are measured: 250 rows gives 100, 30 gives 30, and an empty
        ' table sizes columns by header alone.
        Dim maxRows As Integer = CType(IIf(CType(dataGrid.DataSource, Data.DataTable).Rows.Count > 100, 100, CType(dataGrid.DataSource, Data.DataTable).Rows.Count), Integer)
        Dim currentRow As Integer
        Dim totalColumns As Integer = CType(dataGrid.DataSource, Data.DataTable).Columns.Count
        Dim sf As New System.Drawing.StringFormat(System.Drawing.StringFormat.GenericTypographic) 'Format Flags
        Dim sizeOfString As SizeF
        Dim textString As String
        Dim textWidth As Single

        For currentColumn = 0 To totalColumns - 1

            'set textWidth to the size of the column name
            textString = CType(dataGrid.DataSource, Data.DataTable).Columns.Item(currentColumn).Caption.ToString
            sizeOfString = g.MeasureString(textString, _
                dataGrid.HeaderFont, 500, sf)
            ' The 500 layout width wraps long text, so a column stays near 520 pixels at most. A
            ' 60-pixel header gives 80.
            textWidth = sizeOfString.Width + 20

            'loop through each row in the column and
            'test the width.  if wider than textWidth,
            'then set textWidth = current width
            For currentRow = 0 To maxRows - 1
                sizeOfString = g.MeasureString(dataGrid.Item( _
                    currentRow, currentColumn).ToString, _
                    dataGrid.Font, 500, sf)
                If sizeOfString.Width + 20 > textWidth Then
                    textWidth = sizeOfString.Width + 20 'preferred width
                End If
            Next

            'set the column to the width of the longest data
            'in the column
            dataGrid.TableStyles(0).GridColumnStyles( _
                currentColumn).Width = CType(textWidth, Integer)
        Next
        g.Dispose()
    End Sub

End Class
