' Two designer-friendly components that open a file-browsing dialog, one for picking files to open
' and one for choosing a save target. Each owns a private FileDialog, set to open or save mode in
' its constructor, and exposes a chosen subset of that dialog's settings, its results and the
' settings of its `browser` list as its own properties. The calling order is: set properties, call
' ShowDialog, then read FileName and the other results from the same instance. SaveState and
' LoadState pass the dialog's layout to the inner FileDialog as an XML file, a DataSet or a
' registry key.
Imports System
Imports System.Data
Imports System.Drawing
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

''' <summary>
''' Component that owns one FileDialog in open mode; nearly every member here only reads or writes
''' the matching member of that instance.
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
Public Class OpenFileDialog
    Inherits System.ComponentModel.Component

#Region " Component Designer generated code "

    ''' <summary>
    ''' Used when the designer places the component on a form. MyClass.New() runs the parameterless
    ''' constructor first, so the inner dialog is already in open mode before the component joins
    ''' the container. Disposing the container then disposes this component too.
    ''' </summary>
    Sub New(ByVal Container As IContainer)
        MyClass.New()
        Container.Add(Me)
    End Sub

    Sub New()
        MyBase.New()
        'This call is required by the Windows.Forms Component Designer.
        InitializeComponent()
        ' VB runs field initializers right after MyBase.New(), so m_filedialog already exists
        ' here. The mode must be set before ShowDialog is called.
        m_filedialog.Type = DialogType.Open
    End Sub

    'Component overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The inner dialog is disposed only on an explicit Dispose. On the finalizer path only the
        ' base class is cleaned up.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            m_filedialog.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows.Forms Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows.Forms Component Designer
    'It can be modified using the Windows.Forms Component Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

#End Region 'Component Designer generated code

    ''' <summary>
    ''' The single FileDialog that holds all settings and results for this component. It is declared
    ''' WithEvents, unlike the field in SaveFileDialog.
    ''' </summary>
    Private WithEvents m_filedialog As New FileDialog

    ''' <summary>
    ''' DefaultValue attributes only tell the designer and property grid which value to treat as
    ''' default and leave unserialized. The value the dialog really starts with comes from
    ''' FileDialog.
    ''' </summary>
    <Description("Filters the file types shown in the dialog"), Category("Behavior"), DefaultValue("")> _
    Public Property Filter() As String
        Get
            Return m_filedialog.Filter
        End Get
        Set(ByVal Value As String)
            m_filedialog.Filter = Value
        End Set
    End Property

    ''' <summary>
    ''' The designer treats -1 as this property's default. The value is handed to the inner dialog
    ''' unchanged.
    ''' </summary>
    <Description("Zero-based index for the selected filter"), Category("Behavior"), DefaultValue(-1)> _
    Public Property SelectedFilterIndex() As Integer
        Get
            Return m_filedialog.SelectedFilterIndex
        End Get
        Set(ByVal Value As Integer)
            m_filedialog.SelectedFilterIndex = Value
        End Set

    End Property

    ''' <summary>
    ''' The selected file name from the dialog
    ''' </summary>
    <Browsable(False), Description("The selected file name from the dialog")> _
    Public ReadOnly Property FileName() As String
        Get
            ' Only meaningful after ShowDialog has returned, since it reads the inner dialog's
            ' result. Browsable(False) keeps it out of the property grid.
            Return m_filedialog.FileName
        End Get
    End Property

    ''' <summary>
    ''' The selected file names from the dialog
    ''' </summary>
    <Browsable(False), Description("The selected file names from the dialog")> _
    Public ReadOnly Property FileNames() As String()
        Get
            ' Returns the inner dialog's array directly. A caller that needs several names should
            ' enable Multiselect before showing the dialog.
            Return m_filedialog.FileNames
        End Get
    End Property

    <Browsable(False), Description("The selected CShItem from the dialog")> _
    Public ReadOnly Property SelectedItem() As CShItem
        Get
            ' Gives the chosen item as a CShItem rather than a path string, taken from the same
            ' inner dialog as FileName.
            Return m_filedialog.SelectedItem
        End Get
    End Property

    <Browsable(False), Description("The selected CShItems from the dialog")> _
    Public ReadOnly Property SelectedItems() As CShItem()
        Get
            Return m_filedialog.SelectedItems
        End Get
    End Property

    ''' <summary>
    ''' StartUpDirectory and RootDirectory are both ExpTree.StartDir values and are stored
    ''' separately on the inner dialog.
    ''' </summary>
    <Description("The startup folder for the dialog."), Category("Behavior"), _
    DefaultValue(GetType(ExpTree.StartDir), "None")> _
    Public Property StartUpDirectory() As ExpTree.StartDir
        Get
            Return m_filedialog.StartUpDirectory
        End Get
        Set(ByVal Value As ExpTree.StartDir)
            m_filedialog.StartUpDirectory = Value
        End Set
    End Property

    <Description("RootDirectory for the dialog."), Category("Behavior"), _
    DefaultValue(GetType(ExpTree.StartDir), "None")> _
    Public Property RootDirectory() As ExpTree.StartDir
        Get
            Return m_filedialog.RootDirectory
        End Get
        Set(ByVal Value As ExpTree.StartDir)
            m_filedialog.RootDirectory = Value
        End Set
    End Property

    ''' <summary>
    ''' Passed straight to the inner dialog, so it takes effect the next time ShowDialog is called.
    ''' </summary>
    <Description("Controls whether the dialog will always be the top window - use with TopMost Forms"), _
    Category("Behavior"), DefaultValue(False)> _
    Public Property TopMost() As Boolean
        Get
            Return m_filedialog.TopMost
        End Get
        Set(ByVal Value As Boolean)
            m_filedialog.TopMost = Value
        End Set
    End Property

    <Description("Add hidden files to the dialog."), Category("Behavior"), DefaultValue(True)> _
    Public Property ShowHiddenFiles() As Boolean
        Get
            Return m_filedialog.ShowHiddenFiles
        End Get
        Set(ByVal Value As Boolean)
            m_filedialog.ShowHiddenFiles = Value
        End Set
    End Property

    ''' <summary>
    ''' Exists only on the open dialog. SaveFileDialog has no Multiselect, FileNames or SelectedItem
    ''' members.
    ''' </summary>
    <Description("List View Multiselect."), Category("Behavior"), DefaultValue(False)> _
    Public Property Multiselect() As Boolean
        Get
            Return m_filedialog.Multiselect
        End Get
        Set(ByVal Value As Boolean)
            m_filedialog.Multiselect = Value
        End Set
    End Property

#Region " Explorer Dialog Properties "

#Region " File ListView Properties "

    ''' <summary>
    ''' The property is read-only because the collection belongs to the dialog's browser list.
    ''' Content serialization makes the designer write the collection's items, and CollectionEditor
    ''' lets them be edited in the property grid.
    ''' </summary>
    <Editor(GetType(CollectionEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    Category("Behavior"), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property Columns() As ExpList.ExpListColumnCollection
        Get
            Return m_filedialog.browser.Columns
        End Get
    End Property

    ''' <summary>
    ''' Hidden from code completion by EditorBrowsable(Never), yet shown as "View" in the property
    ''' grid. It reads and writes the browser list's View.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    <DisplayName("View"), Description("Gets or sets the current view for the dialog"), _
    Category("Appearance"), DefaultValue(GetType(ExpListView), "LargeIcon")> _
    Public Property ViewStyle() As ExpListView
        Get
            Return m_filedialog.browser.View
        End Get
        Set(ByVal Value As ExpListView)
            m_filedialog.browser.View = Value
        End Set
    End Property

    ''' <summary>
    ''' This property and the three below forward to the browser list inside the inner dialog rather
    ''' than to the dialog itself.
    ''' </summary>
    <Description("Allow the user to change the available columns by activating the ColumnHeaderContextMenu."), _
    Category("Behavior"), DefaultValue(True)> _
    Public Property AllowColumnChanges() As Boolean
        Get
            Return m_filedialog.browser.AllowColumnChanges
        End Get
        Set(ByVal Value As Boolean)
            m_filedialog.browser.AllowColumnChanges = Value
        End Set
    End Property

    <Description("Allow the user to rename files and folders."), _
    Category("Behavior"), DefaultValue(True)> _
    Public Property AllowRename() As Boolean
        Get
            Return m_filedialog.browser.AllowRename
        End Get
        Set(ByVal Value As Boolean)
            m_filedialog.browser.AllowRename = Value
        End Set
    End Property

    <Description("Allow the user to create new folders."), _
    Category("Behavior"), DefaultValue(True)> _
    Public Property AllowNewFolders() As Boolean
        Get
            Return m_filedialog.browser.AllowNewFolders
        End Get
        Set(ByVal Value As Boolean)
            m_filedialog.browser.AllowNewFolders = Value
        End Set
    End Property

    <Description("Determines whether ExpList columns can be reordered by the user."), _
    Category("Behavior"), DefaultValue(True)> _
    Public Property AllowColumnReorder() As Boolean
        Get
            Return m_filedialog.browser.AllowColumnReorder
        End Get
        Set(ByVal Value As Boolean)
            m_filedialog.browser.AllowColumnReorder = Value
        End Set
    End Property

#End Region 'File ListView Properties

#Region " Form Properties "

    <Category("Options"), Description("Initial location for the dialog")> _
    Public Property StartLocation() As System.Windows.Forms.FormStartPosition
        Get
            ' Maps to the inner dialog's StartPosition, so it uses the same FormStartPosition
            ' values as a form.
            Return m_filedialog.StartPosition
        End Get
        Set(ByVal Value As System.Windows.Forms.FormStartPosition)
            m_filedialog.StartPosition = Value
        End Set
    End Property

#End Region 'Form Properties

#End Region 'Explorer Dialog Properties

#Region " Methods "

    Public Function ShowDialog() As System.Windows.Forms.DialogResult
        ' Returns the inner dialog's result as is. The caller checks it before reading FileName or
        ' FileNames.
        Return m_filedialog.ShowDialog()
    End Function

    Public Sub SaveState(ByVal xmlFile As String)
        ' Builds the DataSet with the parameterless overload and writes it as XML, so this file
        ' form and the DataSet form hold the same state.
        SaveState().WriteXml(xmlFile)
    End Sub

    Public Function SaveState() As DataSet
        Return m_filedialog.SaveState()
    End Function

    Public Sub SaveState(ByVal regKey As RegistryKey)
        ' Passes the registry key straight to the inner dialog; this component does not open,
        ' create or close the key.
        m_filedialog.SaveState(regKey)
    End Sub

    Public Overridable Sub LoadState(ByVal xmlFile As String)
        ' Calls the inner dialog directly rather than through the DataSet overloads, so a derived
        ' class that overrides LoadState(DataSet) does not affect loading from a file.
        m_filedialog.LoadState(xmlFile)
    End Sub

    Public Overridable Sub LoadState(ByVal savedState As DataSet)
        ' Defaults throwOnError to False and calls the overridable two-argument overload, so an
        ' override of that overload also covers this call.
        LoadState(savedState, False)
    End Sub

    Public Overridable Sub LoadState(ByVal savedState As DataSet, ByVal throwOnError As Boolean)
        m_filedialog.LoadState(savedState, throwOnError)
    End Sub

    Public Overridable Sub LoadState(ByVal savedState As RegistryKey)
        LoadState(savedState, False)
    End Sub

    ''' <summary>
    ''' throwOnError is passed through as given; what a failure does is decided by
    ''' FileDialog.LoadState.
    ''' </summary>
    Public Overridable Sub LoadState(ByVal savedState As RegistryKey, ByVal throwOnError As Boolean)
        m_filedialog.LoadState(savedState, throwOnError)
    End Sub

#End Region 'Methods

End Class 'OpenFileDialog

''' <summary>
''' Summary of SaveFileDialog.
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
Public Class SaveFileDialog
    Inherits System.ComponentModel.Component

#Region " Component Designer generated code "

    ''' <summary>
    ''' Same pattern as the open dialog: the parameterless constructor runs first, then the
    ''' component registers with the designer's container.
    ''' </summary>
    Sub New(ByVal Container As IContainer)
        MyClass.New()

        'Required for the win-form component designer mumbo-jumbo
        Container.Add(Me)
    End Sub

    Sub New()
        MyBase.New()
        'This call is required by the Windows.Forms Component Designer.
        InitializeComponent()
        ' The only difference in setup from OpenFileDialog is this mode value on the inner dialog.
        m_filedialog.Type = DialogType.Save
    End Sub

    'Component overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            ' As in OpenFileDialog, the inner dialog is released only when disposing is True.
            m_filedialog.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows.Forms Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows.Forms Component Designer
    'It can be modified using the Windows.Forms Component Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

#End Region 'Component Designer generated code

    ''' <summary>
    ''' Holds all settings and the result for the save dialog. Unlike the open dialog's field, it is
    ''' not declared WithEvents.
    ''' </summary>
    Private m_filedialog As New FileDialog

    <DefaultValue(""), Category("Behavior"), Description("Filters the filetypes shown in the dialog")> _
    Public Property Filter() As String
        Get
            Return m_filedialog.Filter
        End Get
        Set(ByVal Value As String)
            m_filedialog.Filter = Value
        End Set
    End Property

    <DefaultValue(-1), Description("Zero-based index for the selected filter"), Category("Behavior")> _
    Public Property SelectedFilterIndex() As Integer
        Get
            Return m_filedialog.SelectedFilterIndex
        End Get
        Set(ByVal Value As Integer)
            m_filedialog.SelectedFilterIndex = Value
        End Set
    End Property

    <Browsable(False), Description("The selected file name from the Dialog")> _
    Public ReadOnly Property FileName() As String
        Get
            ' Returns a single name only; the save dialog offers no multi-file or CShItem results.
            Return m_filedialog.FileName
        End Get
    End Property


#Region " Explorer Dialog Properties "

    <Description("The startup folder for the dialog."), Category("Behavior"), _
    DefaultValue(GetType(ExpTree.StartDir), "None")> _
    Public Property StartUpDirectory() As ExpTree.StartDir
        Get
            Return m_filedialog.StartUpDirectory
        End Get
        Set(ByVal Value As ExpTree.StartDir)
            m_filedialog.StartUpDirectory = Value
        End Set
    End Property

    <Description("The root folder for the dialog."), Category("Behavior"), _
    DefaultValue(GetType(ExpTree.StartDir), "None")> _
    Public Property RootDirectory() As ExpTree.StartDir
        Get
            Return m_filedialog.RootDirectory
        End Get
        Set(ByVal Value As ExpTree.StartDir)
            m_filedialog.RootDirectory = Value
        End Set
    End Property

    <Description("Controls whether the dialog will always be the top window - use with TopMost Forms"), _
    Category("Behavior"), DefaultValue(False)> _
    Public Property TopMost() As Boolean
        Get
            Return m_filedialog.TopMost
        End Get
        Set(ByVal Value As Boolean)
            m_filedialog.TopMost = Value
        End Set
    End Property

    <Description("Add hidden files to the dialog."), Category("Behavior"), DefaultValue(True)> _
    Public Property ShowHiddenFiles() As Boolean
        Get
            Return m_filedialog.ShowHiddenFiles
        End Get
        Set(ByVal Value As Boolean)
            m_filedialog.ShowHiddenFiles = Value
        End Set
    End Property

    ''' <summary>
    ''' Exists only on the save dialog. It is stored on the inner dialog, which applies it when the
    ''' user gives a name.
    ''' </summary>
    <Description("Whether to append a file extension if none is given. This will append the first extension in the active filter array."), _
        Category("Behavior"), DefaultValue(True)> _
    Public Property Append() As Boolean
        Get
            Return m_filedialog.Append
        End Get
        Set(ByVal Value As Boolean)
            m_filedialog.Append = Value
        End Set
    End Property

#Region " ExpList (FileListView) Properties "

    <Editor(GetType(CollectionEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    Category("Behavior"), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property Columns() As ExpList.ExpListColumnCollection
        Get
            ' Same collection as in OpenFileDialog, owned by the inner dialog's browser list and
            ' serialized by content.
            Return m_filedialog.browser.Columns
        End Get
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
    <DisplayName("View"), Description("Gets or sets the current view for the dialog"), _
    Category("Appearance"), DefaultValue(GetType(ExpListView), "LargeIcon")> _
    Public Property ViewStyle() As ExpListView
        Get
            Return m_filedialog.browser.View
        End Get
        Set(ByVal Value As ExpListView)
            m_filedialog.browser.View = Value
        End Set
    End Property

    <Description("Allow the user to change the available columns by activating the ColumnHeaderContextMenu."), _
    Category("Behavior"), DefaultValue(True)> _
    Public Property AllowColumnChanges() As Boolean
        Get
            Return m_filedialog.browser.AllowColumnChanges
        End Get
        Set(ByVal Value As Boolean)
            m_filedialog.browser.AllowColumnChanges = Value
        End Set
    End Property

    <Description("Allow the user to rename files and folders."), _
        Category("Behavior"), DefaultValue(True)> _
    Public Property AllowRename() As Boolean
        Get
            Return m_filedialog.browser.AllowRename
        End Get
        Set(ByVal Value As Boolean)
            m_filedialog.browser.AllowRename = Value
        End Set
    End Property

    <Description("Allow the user to create new folders."), _
   Category("Behavior"), DefaultValue(True)> _
    Public Property AllowNewFolders() As Boolean
        Get
            Return m_filedialog.browser.AllowNewFolders
        End Get
        Set(ByVal Value As Boolean)
            m_filedialog.browser.AllowNewFolders = Value
        End Set
    End Property

    <Description("Determines whether ExpList columns can be reordered by the user."), _
    Category("Behavior"), DefaultValue(True)> _
    Public Property AllowColumnReorder() As Boolean
        Get
            Return m_filedialog.browser.AllowColumnReorder
        End Get
        Set(ByVal Value As Boolean)
            m_filedialog.browser.AllowColumnReorder = Value
        End Set
    End Property

#End Region 'ExpList (FileListView) Properties

#End Region 'Explorer Dialog Properties

#Region " Form Properties "

    <Category("Options"), Description("Initial location for the dialog")> _
    Public Property StartLocation() As System.Windows.Forms.FormStartPosition
        Get
            Return m_filedialog.StartPosition
        End Get
        Set(ByVal Value As System.Windows.Forms.FormStartPosition)
            m_filedialog.StartPosition = Value
        End Set
    End Property

#End Region

#Region " Methods "

    Public Function ShowDialog() As System.Windows.Forms.DialogResult
        ' Read FileName after this returns, and only when the result shows the user accepted.
        Return m_filedialog.ShowDialog()
    End Function

    Public Sub SaveState(ByVal xmlFile As String)
        ' Writes the same DataSet the parameterless SaveState returns, so LoadState(xmlFile) can
        ' read the file back.
        SaveState().WriteXml(xmlFile)
    End Sub

    Public Function SaveState() As DataSet
        Return m_filedialog.SaveState()
    End Function

    Public Sub SaveState(ByVal regKey As RegistryKey)
        m_filedialog.SaveState(regKey)
    End Sub

    Public Overridable Sub LoadState(ByVal xmlFile As String)
        m_filedialog.LoadState(xmlFile)
    End Sub

    Public Overridable Sub LoadState(ByVal savedState As DataSet)
        ' Loads with throwOnError set to False by going through the overridable two-argument
        ' overload.
        LoadState(savedState, False)
    End Sub

    Public Overridable Sub LoadState(ByVal savedState As DataSet, ByVal throwOnError As Boolean)
        m_filedialog.LoadState(savedState, throwOnError)
    End Sub

    Public Overridable Sub LoadState(ByVal savedState As RegistryKey)
        LoadState(savedState, False)
    End Sub

    Public Overridable Sub LoadState(ByVal savedState As RegistryKey, ByVal throwOnError As Boolean)
        ' Forwards the registry key and the error flag unchanged to the inner dialog.
        m_filedialog.LoadState(savedState, throwOnError)
    End Sub

#End Region 'Methods

End Class 'SaveFileDialog
