<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDocumentStorage
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.gdvPalletLines = New ICSGrid.XtraDBGridView()
        Me.grdListing = New ICSGrid.XtraDBGrid()
        Me.gdvListing = New ICSGrid.XtraDBGridView()
        Me.ofdSaveAsDialog = New System.Windows.Forms.SaveFileDialog()
        CType(Me.gdvPalletLines, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdListing, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gdvListing, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gdvPalletLines
        '
        Me.gdvPalletLines.AllowDetailRowResizing = True
        Me.gdvPalletLines.ChildField = Nothing
        Me.gdvPalletLines.GridControl = Me.grdListing
        Me.gdvPalletLines.GridInit = Nothing
        Me.gdvPalletLines.Name = "gdvPalletLines"
        Me.gdvPalletLines.OptionsBehavior.FocusLeaveOnTab = True
        Me.gdvPalletLines.OptionsCustomization.AllowFilter = False
        Me.gdvPalletLines.OptionsCustomization.AllowQuickHideColumns = False
        Me.gdvPalletLines.OptionsMenu.EnableGroupPanelMenu = False
        Me.gdvPalletLines.OptionsMenu.ShowDateTimeGroupIntervalItems = False
        Me.gdvPalletLines.OptionsMenu.ShowGroupSortSummaryItems = False
        Me.gdvPalletLines.OptionsNavigation.EnterMoveNextColumn = True
        Me.gdvPalletLines.OptionsNavigation.UseTabKey = False
        Me.gdvPalletLines.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never
        Me.gdvPalletLines.OptionsView.ShowGroupPanel = False
        Me.gdvPalletLines.OptionsView.ShowIndicator = False
        Me.gdvPalletLines.ParentField = Nothing
        Me.gdvPalletLines.ParentViewName = Nothing
        Me.gdvPalletLines.RelationshipName = Nothing
        '
        'grdListing
        '
        Me.grdListing.AllowDrop = True
        Me.grdListing.AllowMultipleSelect = True
        Me.grdListing.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.grdListing.FieldCalculationObject = Nothing
        Me.grdListing.GetDataTime = New Decimal(New Integer() {0, 0, 0, 0})
        Me.grdListing.GridColumnInfo = Nothing
        Me.grdListing.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.grdListing.Location = New System.Drawing.Point(4, 5)
        Me.grdListing.MainView = Me.gdvListing
        Me.grdListing.Name = "grdListing"
        Me.grdListing.NextControl = Nothing
        Me.grdListing.PageNumber = 0
        Me.grdListing.PreviousControl = Nothing
        Me.grdListing.QueryObject = Nothing
        Me.grdListing.ShowTopRow = CType(0, Long)
        Me.grdListing.Size = New System.Drawing.Size(818, 480)
        Me.grdListing.TabIndex = 3
        Me.grdListing.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gdvListing, Me.gdvPalletLines})
        '
        'gdvListing
        '
        Me.gdvListing.AllowDetailRowResizing = True
        Me.gdvListing.ChildField = Nothing
        Me.gdvListing.GridControl = Me.grdListing
        Me.gdvListing.GridInit = Nothing
        Me.gdvListing.Name = "gdvListing"
        Me.gdvListing.OptionsBehavior.FocusLeaveOnTab = True
        Me.gdvListing.OptionsCustomization.AllowFilter = False
        Me.gdvListing.OptionsCustomization.AllowGroup = False
        Me.gdvListing.OptionsCustomization.AllowQuickHideColumns = False
        Me.gdvListing.OptionsDetail.ShowDetailTabs = False
        Me.gdvListing.OptionsMenu.EnableColumnMenu = False
        Me.gdvListing.OptionsMenu.EnableGroupPanelMenu = False
        Me.gdvListing.OptionsMenu.ShowDateTimeGroupIntervalItems = False
        Me.gdvListing.OptionsMenu.ShowGroupSortSummaryItems = False
        Me.gdvListing.OptionsNavigation.EnterMoveNextColumn = True
        Me.gdvListing.OptionsNavigation.UseTabKey = False
        Me.gdvListing.OptionsSelection.EnableAppearanceHideSelection = False
        Me.gdvListing.OptionsSelection.MultiSelect = True
        Me.gdvListing.OptionsSelection.UseIndicatorForSelection = False
        Me.gdvListing.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never
        Me.gdvListing.OptionsView.ShowGroupPanel = False
        Me.gdvListing.OptionsView.ShowIndicator = False
        Me.gdvListing.ParentField = Nothing
        Me.gdvListing.ParentViewName = Nothing
        Me.gdvListing.RelationshipName = Nothing
        '
        'frmDocumentStorage
        '
        Me.ClientSize = New System.Drawing.Size(828, 493)
        Me.ControlBox = False
        Me.Controls.Add(Me.grdListing)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmDocumentStorage"
        Me.Text = "Document Storage"
        CType(Me.gdvPalletLines, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdListing, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gdvListing, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents grdListing As ICSGrid.XtraDBGrid
    Friend WithEvents gdvPalletLines As ICSGrid.XtraDBGridView
    Friend WithEvents gdvListing As ICSGrid.XtraDBGridView
    Friend WithEvents ofdSaveAsDialog As System.Windows.Forms.SaveFileDialog
End Class
