' Stand-in for the maker's ICSGrid listing grid, built on the vendor grid: here a read-only
' System.Windows.Forms.DataGrid that runs a listing query kept in table GridConfig.
Imports System.ComponentModel
Imports DBConnector

Namespace DevExpress.XtraGrid.Views.Base

    Public Enum ShowFilterPanelMode
        [Default]
        ShowAlways
        Never
    End Enum

    ''' <summary>A view of a grid; it holds the designer's settings and shows nothing itself.</summary>
    Public Class BaseView
        Inherits Component
        Implements ISupportInitialize

        ' The settings are only held, so nothing waits for the designer to finish.
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace ICSGrid

    ''' <summary>The designer's option groups of a view, all in one class.</summary>
    Public Class XtraDBGridViewOptions
        Public Property FocusLeaveOnTab As Boolean
        Public Property AllowFilter As Boolean
        Public Property AllowGroup As Boolean
        Public Property AllowQuickHideColumns As Boolean
        Public Property ShowDetailTabs As Boolean
        Public Property EnableColumnMenu As Boolean
        Public Property EnableGroupPanelMenu As Boolean
        Public Property ShowDateTimeGroupIntervalItems As Boolean
        Public Property ShowGroupSortSummaryItems As Boolean
        Public Property EnterMoveNextColumn As Boolean
        Public Property UseTabKey As Boolean
        Public Property EnableAppearanceHideSelection As Boolean
        Public Property MultiSelect As Boolean
        Public Property UseIndicatorForSelection As Boolean
        Public Property ShowFilterPanelMode As DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode
        Public Property ShowGroupPanel As Boolean
        Public Property ShowIndicator As Boolean
    End Class

    Public Class XtraDBGridView
        Inherits DevExpress.XtraGrid.Views.Base.BaseView

        Public Property AllowDetailRowResizing As Boolean
        Public Property ChildField As String
        Public Property GridControl As XtraDBGrid
        Public Property GridInit As Object
        Public Property Name As String
        Public Property ParentField As String
        Public Property ParentViewName As String
        Public Property RelationshipName As String
        Public ReadOnly Property OptionsBehavior As New XtraDBGridViewOptions
        Public ReadOnly Property OptionsCustomization As New XtraDBGridViewOptions
        Public ReadOnly Property OptionsDetail As New XtraDBGridViewOptions
        Public ReadOnly Property OptionsMenu As New XtraDBGridViewOptions
        Public ReadOnly Property OptionsNavigation As New XtraDBGridViewOptions
        Public ReadOnly Property OptionsSelection As New XtraDBGridViewOptions
        Public ReadOnly Property OptionsView As New XtraDBGridViewOptions
    End Class

    Public Class XtraDBGrid
        Inherits DataGrid

        Private _sSQL As String = ""
        Private _dbcDatabase As clsSQLiteDatabase
        Private _chlHandler As CentralHandlerLibrary.Handler
        Private _dicSQLVariables As New Dictionary(Of String, Object)

        ' The designer's settings of the vendor grid.
        Public Property AllowMultipleSelect As Boolean
        Public Property FieldCalculationObject As Object
        Public Property GetDataTime As Decimal
        Public Property GridColumnInfo As Object
        Public Property MainView As XtraDBGridView
        Public Property NextControl As Control
        Public Property PageNumber As Integer
        Public Property PreviousControl As Control
        Public Property QueryObject As Object
        Public Property ShowTopRow As Long
        Public ReadOnly Property ViewCollection As New List(Of DevExpress.XtraGrid.Views.Base.BaseView)

        Public Sub New()
            ' The form changes the rows itself, and reads them by the grid's row index.
            [ReadOnly] = True
            AllowSorting = False
            ContextMenuStrip = New ContextMenuStrip
        End Sub

        ''' <summary>A click on a cell makes its row current, without opening the cell editor.</summary>
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            Dim htiHit As HitTestInfo = HitTest(e.X, e.Y)
            If htiHit.Type <> HitTestType.Cell Then
                MyBase.OnMouseDown(e)
            Else
                CurrentRowIndex = htiHit.Row
            End If
        End Sub

        ''' <summary>-1 when the grid has no row.</summary>
        Public Shadows Property CurrentRowIndex As Integer
            Get
                If BindingContext Is Nothing OrElse DataSource Is Nothing OrElse BindingContext(DataSource).Count = 0 Then Return -1
                Return MyBase.CurrentRowIndex
            End Get
            Set(ByVal iValue As Integer)
                MyBase.CurrentRowIndex = iValue
            End Set
        End Property

        Public WriteOnly Property SQLVariables(ByVal sPlaceholder As String) As Object
            Set(ByVal oValue As Object)
                _dicSQLVariables(sPlaceholder) = oValue
            End Set
        End Property

        ''' <summary>Loads the listing query named sConfigName from table GridConfig.</summary>
        Public Sub InitialiseGrid(ByVal sConfigName As String, ByVal dbcDatabase As iDatabaseInterface, ByVal chlHandler As CentralHandlerLibrary.Handler)
            _dbcDatabase = dbcDatabase
            _chlHandler = chlHandler
            Dim dtsDataset As DataSet = _dbcDatabase.GetDataSet("SELECT SQL FROM GridConfig WHERE Name = @p0", sConfigName)
            If _dbcDatabase.DatasetIsEmpty(dtsDataset) = TrueFalseErrorType.FALSE_TYPE Then
                _sSQL = dtsDataset.Tables(0).Rows(0).Item(0).ToString
            Else
                _chlHandler.Err_Handler("InitialiseGrid", "No listing query named " & sConfigName & ".", MsgBoxStyle.Critical)
            End If
        End Sub

        ''' <summary>
        ''' Runs the listing query, each SQLVariables placeholder passed as a parameter, and shows its
        ''' result from its first row (bKeepPosition is the vendor grid's and has no use here).
        ''' </summary>
        Public Sub RefreshData(ByVal bKeepPosition As Boolean)
            Dim sSQL As String = _sSQL
            Dim lstValues As New List(Of Object)
            For Each kvpVariable As KeyValuePair(Of String, Object) In _dicSQLVariables
                sSQL = sSQL.Replace(kvpVariable.Key, "@p" & lstValues.Count)
                lstValues.Add(kvpVariable.Value)
            Next
            Dim dtsDataset As DataSet = _dbcDatabase.GetDataSet(sSQL, lstValues.ToArray)
            If dtsDataset Is Nothing Then
                _chlHandler.Err_Handler("RefreshData", _dbcDatabase.GetErrorException, MsgBoxStyle.Critical)
                Exit Sub
            End If
            DataSource = dtsDataset.Tables(0).DefaultView
            ' Mono's DataGrid moves to the first row added to an empty list before it rebuilds its
            ' rows, throws, and leaves its private setting_current_cell flag set, so that it ignores
            ' every later move of the current row. A row added clears the flag.
            AddHandler dtsDataset.Tables(0).RowChanged, Sub(sender, e) If e.Action = DataRowAction.Add Then GetType(DataGrid).GetField("setting_current_cell", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(Me, False)
        End Sub

        ''' <summary>The index of a column as Item(row, column) takes it.</summary>
        Public Function ColIndex(ByVal sColumn As String) As Integer
            Return DirectCast(DataSource, DataView).Table.Columns.IndexOf(sColumn)
        End Function

        ''' <summary>
        ''' Adds an item to the right-click menu; "-" adds a separator. The vendor grid's last two
        ''' settings (its toolbar button and image) have nothing to match on this menu.
        ''' </summary>
        Public Sub AddNewMenu(ByVal sText As String, ByVal sName As String, ByVal sKey As String, ByVal bEnabled As Boolean, _
                              ByVal evhClick As EventHandler, ByVal bToolbar As Boolean, ByVal sImage As String)
            If sText = "-" Then
                ContextMenuStrip.Items.Add(New ToolStripSeparator)
            Else
                ContextMenuStrip.Items.Add(New ToolStripMenuItem(sText, Nothing, evhClick, sName) With {.Enabled = bEnabled})
            End If
        End Sub

    End Class

End Namespace
