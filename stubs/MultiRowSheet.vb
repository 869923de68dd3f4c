' Stand-in for the grid vendor's GrapeCity.Win.ElTabelle.MultiRowSheet (not served): a DataGridView
' whose columns come from a TemplateData, read from the form's resx text "name|format|width;...".
Imports System.ComponentModel
Imports System.Globalization

Namespace GrapeCity.Win.ElTabelle
    ''' <summary>The grid's template: its columns, each with a display format and a width.</summary>
    <TypeConverter(GetType(TemplateDataConverter))>
    Public Class TemplateData
        Public ReadOnly Columns As New List(Of String())

        Public Sub New(ByVal strTemplate As String)
            For Each strCol As String In strTemplate.Split(";"c)
                If strCol.Trim <> "" Then Columns.Add(strCol.Trim.Split("|"c))
            Next
        End Sub
    End Class

    Public Class TemplateDataConverter
        Inherits TypeConverter
        Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
            Return sourceType Is GetType(String) OrElse MyBase.CanConvertFrom(context, sourceType)
        End Function
        Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object) As Object
            If TypeOf value Is String Then Return New TemplateData(CStr(value))
            Return MyBase.ConvertFrom(context, culture, value)
        End Function
    End Class

    Public Class MultiRowHeaders
        Public MaxMHeaders As Integer
    End Class

    Public Class MultiRowFooters
        Public MaxMFooters As Integer
    End Class

    ''' <summary>One cell: Text for a caption, Value for a number shown in its column's format.</summary>
    Public Class MultiRowCell
        Private mCell As DataGridViewCell
        Public Sub New(ByVal cell As DataGridViewCell)
            mCell = cell
        End Sub
        Public Property Text() As String
            Get
                Return CStr(mCell.FormattedValue)
            End Get
            Set(ByVal value As String)
                mCell.Value = value
            End Set
        End Property
        Public Property Value() As Object
            Get
                Return mCell.Value
            End Get
            Set(ByVal value As Object)
                mCell.Value = value
            End Set
        End Property
    End Class

    Public Class MultiRowSheet
        Inherits DataGridView
        Private mData As TemplateData
        Public ReadOnly RowHeaders As New MultiRowHeaders
        Public ReadOnly RowFooters As New MultiRowFooters

        Public Sub New()
            Me.AllowUserToAddRows = False
            Me.AllowUserToDeleteRows = False
            Me.ReadOnly = True
            Me.RowHeadersVisible = False
        End Sub

        Public Property Data() As TemplateData
            Get
                Return mData
            End Get
            Set(ByVal value As TemplateData)
                mData = value
                Me.Columns.Clear()
                For Each strCol() As String In value.Columns
                    Dim col As New DataGridViewTextBoxColumn With {.Name = strCol(0), .HeaderText = strCol(0), .Width = CInt(strCol(2)),
                                                                  .SortMode = DataGridViewColumnSortMode.NotSortable}
                    col.DefaultCellStyle.Format = strCol(1)
                    If strCol(1) <> "" Then col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    Me.Columns.Add(col)
                Next
            End Set
        End Property

        ''' <summary>The number of rows.</summary>
        Public Property MaxMRows() As Integer
            Get
                Return Me.RowCount
            End Get
            Set(ByVal value As Integer)
                Me.RowCount = value
            End Set
        End Property

        Default Public Overloads ReadOnly Property Item(ByVal intRow As Integer, ByVal strColumn As String) As MultiRowCell
            Get
                Return New MultiRowCell(Me.Rows(intRow).Cells(strColumn))
            End Get
        End Property
    End Class
End Namespace
