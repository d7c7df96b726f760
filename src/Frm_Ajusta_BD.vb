' Windows Forms window that also holds the program's Main routine, which runs a new instance of it
' on the UI message loop. Its constructor builds the controls through InitializeComponent and then
' calls Util.File.tranca on a fixed path. If that call returns False, it warns and ends the whole
' process, so the form never appears. The WithEvents fields hold the grids, timer, button,
' progress bar, group box and zip control that event handlers can bind through Handles clauses.
' Dispose releases the components container and then defers to the base Form.
Partial Public Class Frm_Ajusta_BD
    Inherits System.Windows.Forms.Form

    ' **************************************************
    ' Dim dimensionadas COM_EVENTOS para os componentes
    ' **************************************************

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods in this partial class attach to these objects' events with Handles;
    ''' assigning a new object to a field moves those handlers to it.
    ''' </summary>
    Friend WithEvents GridColumn2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemImageComboBox1 As DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
    Friend WithEvents GridView3 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn10 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn11 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn6 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn7 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemImageComboBox2 As DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
    Friend WithEvents GridView4 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemImageComboBox3 As DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
    Friend WithEvents GridView6 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn3 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn4 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn5 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn8 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemImageComboBox4 As DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
    Friend WithEvents GridView8 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn9 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridControl5 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView9 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn12 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemImageComboBox5 As DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
    Friend WithEvents GridView10 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents GridColumn13 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn14 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents btnBegin As System.Windows.Forms.Button
    Friend WithEvents pbStatus As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents gbxStatus As Stimulsoft.Controls.StiGroupBox
    Friend WithEvents gdvOriginal As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gdcOriginal As DevExpress.XtraGrid.GridControl
    Friend WithEvents gdcComum As DevExpress.XtraGrid.GridControl
    Friend WithEvents gdvComum As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gdcOriginal_C As DevExpress.XtraGrid.GridControl
    Friend WithEvents gdvOriginal_C As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gdcComum_C As DevExpress.XtraGrid.GridControl
    Friend WithEvents gdvComum_C As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents axZip As AxACTIVEZIPLib.AxActiveZip

    'O ponto de entrada principal para o aplicativo
    <STAThread()> Shared Sub Main()
        ' Application.Run blocks until this form closes; STAThread is required because Windows
        ' Forms and ActiveX controls such as axZip need a single-threaded apartment.
        Application.Run(New Frm_Ajusta_BD)
    End Sub

    Public Sub New()
        ' Controls are created before the instance check, so even a start that is refused builds
        ' the whole form before exiting.
        MyBase.New()

        'Esta chamada é exigida pelo Windows Form Designer.
        InitializeComponent()


        ' A False result for this fixed absolute path is treated as another BDNet instance already
        ' running.
        If Not (Util.File.tranca("c:\ms\sellerionet\BDNet.txt")) Then

            ' End stops the process at once without closing forms or running Dispose, so the form
            ' built above is never shown.
            MsgBox("Outra instância do aplicativo [BDNet] está em execução !", MsgBoxStyle.Exclamation, Modulo.ComCls.paf_nome)
            End

        End If


        'Adicione inicializações após a chamada a InitializeComponent()

    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components is Nothing when the designer placed nothing in the container; disposing is
        ' False on the finalizer path, where managed objects must not be touched.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call disposes the child controls in the form's Controls collection, whether or
        ' not components existed.
        MyBase.Dispose(disposing)
    End Sub
End Class
