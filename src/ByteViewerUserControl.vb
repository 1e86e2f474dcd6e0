Imports System.ComponentModel.Design

''' <summary>
''' User control wrapper for the ByteViewer class, which provides
''' tools to display the contents of a byte-array in a hexadecimal,
''' text, base-64 or image format.
''' </summary>
Public Class ByteViewerUserControl

    ''' <summary>
    ''' Created only in the Load handler, so _bv is Nothing until Load has run. Any PopulateViewer
    ''' call before that throws, the catch swallows it, and the viewer stays empty.
    ''' </summary>
    Private _bv As ByteViewer
    Private _initfilename As String

    ''' <summary>
    ''' Parameterless constructor.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Overload constructor to allow specification of a
    ''' filename to load at creation time.
    ''' </summary>
    ''' <param name="filename">Filename to load when the control is loaded.</param>
    Public Sub New(ByVal filename As String)

        Me.New()

        ' Only stored here, because the viewer that would read the file does not exist until Load.
        _initfilename = filename

    End Sub

    Private Sub ByteViewerUserControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any failure while building the viewer or the menu is swallowed, leaving the toolbar
        ' without a viewer.
        Try
            _bv = New ByteViewer
            _bv.Dock = DockStyle.Fill
            Me.Controls.Add(_bv)
            _bv.BringToFront()

            ' One menu item is added per DisplayMode name. The click handler parses the item text
            ' back into the enum, so the item text must stay equal to the name.
            For Each displayModeChoice In System.Enum.GetNames(GetType(DisplayMode))
                Dim menuItem As ToolStripItem = DisplayTypeToolStripDropDownButton.DropDownItems.Add(displayModeChoice)

                AddHandler menuItem.Click, AddressOf DisplayModeContextManuHandler
            Next displayModeChoice

            ' If we were given an initial filename, load it 
            If Not _initfilename = "" Then
                ' Reached only for a non-empty name. In VB a Nothing string compares equal to "",
                ' so both are skipped.
                PopulateViewer(_initfilename)
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Blanks the display.
    ''' </summary>
    Private Sub ClearViewer()
        Try
            _bv.SetBytes(Nothing)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Populates the viewer with the contents of a data-row
    ''' column.
    ''' </summary>
    ''' <param name="dr">The row holding the data.</param>
    ''' <param name="dc">The column.</param>
    Public Sub PopulateViewer(ByVal dr As DataRow, ByVal dc As DataColumn)
        Try
            ' A value that is not a Byte array, including DBNull, fails the cast and blanks the
            ' display. If there is no parent form, the next line throws and the catch clears the
            ' bytes just shown.
            PopulateViewer(CType(dr(dc), Byte()))
            Me.ParentForm.Text = dc.ColumnName
        Catch ex As Exception
            ClearViewer()
        End Try
    End Sub

    ''' <summary>
    ''' Populates the viewer with bytes.
    ''' </summary>
    ''' <param name="data">Byte collection to display.</param>
    Public Sub PopulateViewer(ByVal data() As Byte)
        Try
            _bv.SetBytes(data)
        Catch ex As Exception
            ClearViewer()
        End Try
    End Sub

    ''' <summary>
    ''' Populates the viewer with the contents of a file.
    ''' </summary>
    ''' <param name="filename">Filename to open.</param>
    ''' <remarks>The filename is not validated in any way.</remarks>
    Public Sub PopulateViewer(ByVal filename As String)
        Try
            If Not filename Is Nothing Then
                _bv.SetFile(filename)
                ' The title becomes the file name. Without a parent form
                ' this throws and the loaded file is cleared again.
                Me.ParentForm.Text = filename
            End If
        Catch ex As Exception
            ClearViewer()
        End Try
    End Sub

    ''' <summary>
    ''' Shows a form holding a bytecolumn viewer with the contents of 
    ''' a file.
    ''' </summary>
    ''' <param name="filename">File to open.</param>
    ''' <remarks>No validation is performed.</remarks>
    Public Shared Sub ShowSimpleForm(ByVal filename As String)
        ShowSimpleForm(filename, Nothing)
    End Sub

    ''' <summary>
    ''' Shows a form holding a bytecolumn viewer with the contents of 
    ''' a file.
    ''' </summary>
    ''' <param name="filename">File to open.</param>
    ''' <param name="mdiParent">MDI parent form to use.</param>
    ''' <remarks>No validation is performed.</remarks>
    Public Shared Sub ShowSimpleForm(ByVal filename As String, ByVal mdiParent As Form)
        Dim bv As New ByteViewerUserControl(filename)
        Dim bvf As New UserControlHostForm(filename, bv)
        bvf.MdiParent = mdiParent
        bvf.Show()
    End Sub

    ''' <summary>
    ''' Shows a form holding a bytecolumn viewer with the contents of 
    ''' a data-row column.
    ''' </summary>
    ''' <param name="dr">The row holding the data.</param>
    ''' <param name="dc">The column.</param>
    ''' <param name="mdiParent">MDI parent form to use.</param>
    ''' <remarks>No validation is performed.</remarks>
    Public Shared Sub ShowSimpleForm(ByVal dr As DataRow, ByVal dc As DataColumn, ByVal mdiParent As Form)
        Try
            Dim bv As New ByteViewerUserControl
            Dim bfv As New UserControlHostForm(Nothing, bv)
            bfv.MdiParent = mdiParent
            ' The form is shown before populating because _bv is created only in this control's
            ' Load.
            bfv.Show()
            bv.PopulateViewer(dr, dc)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Handles the change of the viewing mode.
    ''' </summary>
    ''' <param name="sender">The selected viewing mode.</param>
    ''' <param name="e">Click event arguments.</param>
    Private Sub DisplayModeContextManuHandler(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim selectedMenuItem As ToolStripItem = sender
            ' Enum.Parse is case-sensitive and throws for text that is not a DisplayMode name; the
            ' error is swallowed and the mode stays unchanged.
            _bv.SetDisplayMode([Enum].Parse(GetType(DisplayMode), selectedMenuItem.Text))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Opens a file via the filedialog 
    ''' </summary>
    Private Sub openFile()

        Try

            If AnyFileOpenFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                PopulateViewer(AnyFileOpenFileDialog.FileName)
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Saves the viewer contents to a file.
    ''' </summary>
    Private Sub saveFile()
        Try
            If SaveBytesFileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' Write failures are reported to the user in a message box.
                _bv.SaveToFile(SaveBytesFileDialog.FileName)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    Private Sub OpenToolstripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolstripButton.Click
        openFile()
    End Sub

    Private Sub SaveToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripButton.Click
        saveFile()
    End Sub
End Class
