' Shows the attributes of one repository object in a grid. The grid is filled from the
' repository's GetObjectAttributes for the current handle's identifier. Filling happens both when
' the control loads and whenever ObjectHandle is assigned, so the handle can be set or changed
' after construction. Exceptions during loading or filling are logged through TraceLog and are not
' rethrown.
Imports Replay.SearchTermFactory
Imports Replay.DataGridHelper
Imports Replay.StringHelper

Public Class RepositoryObjectSearchAttributesUserControl

    Private _rep As Repository
    Private _hand As RepositoryObjectHandle

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub New(ByVal rep As Repository, ByVal hand As RepositoryObjectHandle)
        Me.New()

        _rep = rep
        _hand = hand

    End Sub

    Public Property ObjectHandle() As RepositoryObjectHandle
        Get
            Return _hand
        End Get
        Set(ByVal Value As RepositoryObjectHandle)
            _hand = Value
            ' Assigning a handle refills the grid at once, so the same control can be pointed at
            ' another object after it has loaded.
            populateAttributeGrid()
        End Set
    End Property

    Private Sub RepositoryObjectSearchAttributesUserControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' At design time, stop before touching the grid data, because no repository has been
            ' supplied.
            If Me.DesignMode Then Exit Sub

            PropertiesTrueDBGrid.Dock = DockStyle.Fill

            populateAttributeGrid()

        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub


    Private Sub populateAttributeGrid()
        Try
            ' With no handle there is nothing to query, and the grid keeps whatever it showed
            ' before.
            If _hand Is Nothing Then Exit Sub

            PropertiesTrueDBGrid.DataSource = _rep.GetObjectAttributes(_hand.Identifier)

            SetupDefaultGrid(PropertiesTrueDBGrid)
            BuildGridDataViewSubMenu(PropertiesTrueDBGrid, PropertiesDataGridContextMenu.MenuItems)

            Dim dt As DataTable = PropertiesTrueDBGrid.DataSource

            SetupDefaultAppearance(PropertiesTrueDBGrid)

        Catch ex As Exception
            TraceLog.Log(ex)
        End Try
    End Sub

End Class
