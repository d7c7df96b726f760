' Stand-in for the DevExpress controls (XtraGrid, XtraEditors) that AjustaBD's form uses; DevExpress
' is not to be had here. Only the members the form's files use. A GridView reads its GridControl's
' DataSource (a DataView) in the order its SortInfo sets; the look-and-feel values are only held.

Namespace DevExpress.Utils
    Public Enum DefaultBoolean
        [True]
    End Enum

    Public Class AppearanceOptions
        Public Property UseBackColor As Boolean
        Public Property UseBorderColor As Boolean
        Public Property UseForeColor As Boolean
        Public Property UseFont As Boolean
    End Class

    Public Class AppearanceObject
        Public Property BackColor As Color
        Public Property BackColor2 As Color
        Public Property BorderColor As Color
        Public Property ForeColor As Color
        Public Property Font As Font
        Public Property GradientMode As Drawing2D.LinearGradientMode
        Public ReadOnly Property Options As New AppearanceOptions
    End Class
End Namespace

Namespace DevExpress.Data
    Public Enum ColumnSortOrder
        None
        Ascending
        Descending
    End Enum
End Namespace

Namespace DevExpress.LookAndFeel
    Public Enum LookAndFeelStyle
        UltraFlat
    End Enum

    Public Class UserLookAndFeel
        Public Property Style As LookAndFeelStyle
        Public Property UseDefaultLookAndFeel As Boolean
        Public Property UseWindowsXPTheme As Boolean
    End Class
End Namespace

Namespace DevExpress.XtraEditors.Controls
    Public Enum ButtonPredefines
        Combo
    End Enum

    Public Enum BorderStyles
        HotFlat
    End Enum

    Public Enum ProgressViewStyle
        Broken
    End Enum

    Public Class EditorButton
        Public ReadOnly Kind As ButtonPredefines
        Public Sub New(ByVal kind As ButtonPredefines)
            Me.Kind = kind
        End Sub
    End Class

    Public Class ImageComboBoxItem
        Public ReadOnly Description As String
        Public ReadOnly Value As Object
        Public ReadOnly ImageIndex As Integer
        Public Sub New(ByVal description As String, ByVal value As Object, ByVal imageIndex As Integer)
            Me.Description = description
            Me.Value = value
            Me.ImageIndex = imageIndex
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraEditors.Repository
    Public Class RepositoryItem
        Implements ComponentModel.ISupportInitialize
        Public Property Name As String
        Public Property AutoHeight As Boolean
        Public Property AccessibleName As String
        Public ReadOnly Property Appearance As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
        Public Property BorderStyle As DevExpress.XtraEditors.Controls.BorderStyles
        Public Sub BeginInit() Implements ComponentModel.ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RepositoryItemImageComboBox
        Inherits RepositoryItem
        Public ReadOnly Property Buttons As New List(Of DevExpress.XtraEditors.Controls.EditorButton)
        Public ReadOnly Property Items As New List(Of DevExpress.XtraEditors.Controls.ImageComboBoxItem)
    End Class

    Public Class RepositoryItemProgressBar
        Inherits RepositoryItem
        Public Property StartColor As Color
        Public Property EndColor As Color
        Public Property ProgressViewStyle As DevExpress.XtraEditors.Controls.ProgressViewStyle
    End Class
End Namespace

Namespace DevExpress.XtraEditors
    ''' <summary>A WinForms progress bar whose Position (0 to 100) is the bar's value.</summary>
    Public Class ProgressBarControl
        Inherits ProgressBar
        Public ReadOnly Property Properties As New DevExpress.XtraEditors.Repository.RepositoryItemProgressBar

        Public Property Position As Integer
            Get
                Return Value
            End Get
            Set(ByVal v As Integer)
                Value = Math.Max(Minimum, Math.Min(Maximum, v))
            End Set
        End Property

        Public Property EditValue As Object
            Get
                Return Position
            End Get
            Set(ByVal v As Object)
                Position = CInt(v)
            End Set
        End Property
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Columns
    Public Class OptionsColumn
        Public Property AllowEdit As Boolean = True
        Public Property AllowSort As DevExpress.Utils.DefaultBoolean
    End Class

    Public Class GridColumn
        Public Property Name As String
        Public Property Caption As String
        Public Property FieldName As String
        Public Property Visible As Boolean
        Public Property VisibleIndex As Integer
        Public Property Width As Integer
        Public ReadOnly Property OptionsColumn As New OptionsColumn
    End Class

    Public Class GridColumnSortInfo
        Public ReadOnly Column As GridColumn
        Public ReadOnly SortOrder As DevExpress.Data.ColumnSortOrder
        Public Sub New(ByVal column As GridColumn, ByVal sortOrder As DevExpress.Data.ColumnSortOrder)
            Me.Column = column
            Me.SortOrder = sortOrder
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Base
    Public Class BaseView
        Implements ComponentModel.ISupportInitialize
        Public Property Name As String
        Public Property GridControl As DevExpress.XtraGrid.GridControl
        Public Sub BeginInit() Implements ComponentModel.ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Grid
    Public Enum GroupFooterShowMode
        Hidden
    End Enum

    ''' <summary>The appearances the designer sets, one object each.</summary>
    Public Class GridViewAppearances
        Public ReadOnly Property ColumnFilterButton As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property ColumnFilterButtonActive As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property Empty As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property EvenRow As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property FilterCloseButton As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property FilterPanel As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property FixedLine As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property FocusedCell As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property FocusedRow As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property FooterPanel As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property GroupButton As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property GroupFooter As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property GroupPanel As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property GroupRow As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property HeaderPanel As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property HideSelectionRow As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property HorzLine As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property OddRow As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property Preview As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property Row As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property RowSeparator As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property SelectedRow As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property TopNewRow As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property VertLine As New DevExpress.Utils.AppearanceObject
    End Class

    Public Class GridOptions
        Public Property AllowIncrementalSearch As Boolean
        Public Property EnableGroupPanelMenu As Boolean
        Public Property PrintDetails As Boolean
        Public Property PrintFilterInfo As Boolean
        Public Property PrintPreview As Boolean
        Public Property MultiSelect As Boolean
        Public Property EnableAppearanceEvenRow As Boolean
        Public Property EnableAppearanceOddRow As Boolean
        Public Property ShowGroupPanel As Boolean
        Public Property ShowHorzLines As Boolean
        Public Property ShowIndicator As Boolean
    End Class

    ''' <summary>Reads the rows of its GridControl's DataSource, sorted as SortInfo says.</summary>
    Public Class GridView
        Inherits DevExpress.XtraGrid.Views.Base.BaseView
        Public ReadOnly Property Appearance As New GridViewAppearances
        Public ReadOnly Property Columns As New List(Of DevExpress.XtraGrid.Columns.GridColumn)
        Public ReadOnly Property SortInfo As New List(Of DevExpress.XtraGrid.Columns.GridColumnSortInfo)
        Public Property GroupFooterShowMode As GroupFooterShowMode
        Public Property GroupRowHeight As Integer
        Public ReadOnly Property OptionsBehavior As New GridOptions
        Public ReadOnly Property OptionsMenu As New GridOptions
        Public ReadOnly Property OptionsPrint As New GridOptions
        Public ReadOnly Property OptionsSelection As New GridOptions
        Public ReadOnly Property OptionsView As New GridOptions

        ''' <summary>The source as a DataView sorted by the SortInfo columns it holds.</summary>
        Private Function Rows() As DataView
            If GridControl Is Nothing OrElse GridControl.DataSource Is Nothing Then Return Nothing
            Dim view As DataView = CType(GridControl.DataSource, DataView)
            Dim order As New List(Of String)
            For Each info As DevExpress.XtraGrid.Columns.GridColumnSortInfo In SortInfo
                If info.SortOrder <> DevExpress.Data.ColumnSortOrder.None AndAlso view.Table.Columns.Contains(info.Column.FieldName) Then
                    order.Add("[" & info.Column.FieldName & "]" & If(info.SortOrder = DevExpress.Data.ColumnSortOrder.Descending, " DESC", " ASC"))
                End If
            Next
            view.Sort = String.Join(", ", order)
            Return view
        End Function

        Public ReadOnly Property RowCount As Integer
            Get
                Dim view As DataView = Rows()
                Return If(view Is Nothing, 0, view.Count)
            End Get
        End Property

        Public Function GetRowCellDisplayText(ByVal rowHandle As Integer, ByVal fieldName As String) As String
            Dim view As DataView = Rows()
            If view Is Nothing OrElse rowHandle < 0 OrElse rowHandle >= view.Count OrElse Not view.Table.Columns.Contains(fieldName) Then Return ""
            Dim value As Object = view(rowHandle)(fieldName)
            Return If(IsDBNull(value), "", value.ToString())
        End Function
    End Class
End Namespace

Namespace DevExpress.XtraGrid
    Public Class EmbeddedNavigator
        Public Property Name As String
    End Class

    ''' <summary>Holds the data the form binds late (a DataView) and the views that show it.</summary>
    Public Class GridControl
        Inherits Control
        Implements ComponentModel.ISupportInitialize
        Public Property DataSource As Object
        Public Property MainView As DevExpress.XtraGrid.Views.Base.BaseView
        Public ReadOnly Property EmbeddedNavigator As New EmbeddedNavigator
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel
        Public ReadOnly Property RepositoryItems As New List(Of DevExpress.XtraEditors.Repository.RepositoryItem)
        Public ReadOnly Property ViewCollection As New List(Of DevExpress.XtraGrid.Views.Base.BaseView)
        Public Sub BeginInit() Implements ComponentModel.ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
