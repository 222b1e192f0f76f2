' Two designer-friendly components each wrap their own inner FileDialog, one set up for opening
' files and one for saving. Every public property forwards straight to that inner dialog or to its
' browser member, so neither wrapper keeps any setting of its own. The constructors choose the
' dialog type after designer initialization, and ShowDialog, SaveState and LoadState delegate the
' same way. Dispose releases the inner dialog together with the designer container.
Imports System.IO
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Runtime.InteropServices

''' <summary>
''' ClassInterfaceType.None stops COM from generating a class interface for this component, so COM
''' clients reach it only through interfaces or late binding.
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
Public Class OpenFileDialog
    Inherits System.ComponentModel.Component

    ''' <summary>
    ''' The one inner dialog that every property and method below reads or writes; it is created
    ''' with the instance, given its Type in the parameterless constructor and disposed in Dispose.
    ''' </summary>
    Private WithEvents m_filedialog As New FileDialog

    ''' <summary>
    ''' DefaultValue only tells the designer when to serialize or reset the property; the value in
    ''' effect before the first set is whatever the inner dialog starts with.
    ''' </summary>
    <DefaultValue(""), _
     Category("Behavior"), _
     Description("Filters the file types shown in the dialog")> _
    Public Property Filter() As String
        Get
            Return m_filedialog.Filter
        End Get
        Set(ByVal Value As String)
            m_filedialog.Filter = Value
        End Set
    End Property

    <Category("Behavior"), _
     DefaultValue(-1), _
     Description("Zero-based index for the selected filter")> _
    Public Property SelectedFilterIndex() As Integer
        Get
            Return m_filedialog.SelectedFilterIndex
        End Get
        Set(ByVal Value As Integer)
            m_filedialog.SelectedFilterIndex = Value
        End Set
    End Property

    ''' <summary>
    ''' Browsable(False) keeps this result out of the property grid; it has no setter and reads
    ''' whatever the inner dialog currently holds.
    ''' </summary>
    <Browsable(False), _
     Description("The selected file name from the dialog")> _
    Public ReadOnly Property FileName() As String
        Get
            Return m_filedialog.FileName
        End Get
    End Property

    <Browsable(False), _
     Description("The selected file names from the dialog")> _
    Public ReadOnly Property FileNames() As String()
        Get
            Return m_filedialog.FileNames
        End Get
    End Property

    <Browsable(False), _
     Description("The selected CShItem from the dialog")> _
    Public ReadOnly Property SelectedItem() As CShItem
        Get
            Return m_filedialog.SelectedItem
        End Get
    End Property

    <Browsable(False), _
     Description("The selected CShItems from the dialog")> _
    Public ReadOnly Property SelectedItems() As CShItem()
        Get
            Return m_filedialog.SelectedItems
        End Get
    End Property

    ''' <summary>
    ''' The type-and-string form of DefaultValue makes the designer convert the name "None" into the
    ''' ExpTree.StartDir enum value before comparing.
    ''' </summary>
    <Category("Behavior"), _
     DefaultValue(GetType(ExpTree.StartDir), "None"), _
     Description("The startup folder for the dialog.")> _
    Public Property StartUpDirectory() As ExpTree.StartDir
        Get
            Return m_filedialog.StartUpDirectory
        End Get
        Set(ByVal Value As ExpTree.StartDir)
            m_filedialog.StartUpDirectory = Value
        End Set
    End Property

    <Category("Behavior"), _
     DefaultValue(GetType(ExpTree.StartDir), "None"), _
     Description("RootDirectory for the dialog.")> _
    Public Property RootDirectory() As ExpTree.StartDir
        Get
            Return m_filedialog.RootDirectory
        End Get
        Set(ByVal Value As ExpTree.StartDir)
            m_filedialog.RootDirectory = Value
        End Set
    End Property

    <Category("Behavior"), _
     DefaultValue(False), _
     Description("Controls whether the dialog will always be the top window - use with TopMost Forms")> _
    Public Property TopMost() As Boolean
        Get
            Return m_filedialog.TopMost
        End Get
        Set(ByVal Value As Boolean)
            m_filedialog.TopMost = Value
        End Set
    End Property

    <Category("Behavior"), _
     DefaultValue(True), _
     Description("Add hidden files to the dialog.")> _
    Public Property ShowHiddenFiles() As Boolean
        Get
            Return m_filedialog.ShowHiddenFiles
        End Get
        Set(ByVal Value As Boolean)
            m_filedialog.ShowHiddenFiles = Value
        End Set
    End Property

    <Category("Behavior"), _
     DefaultValue(False), _
     Description("List View Multiselect.")> _
    Public Property Multiselect() As Boolean
        Get
            Return m_filedialog.Multiselect
        End Get
        Set(ByVal Value As Boolean)
            m_filedialog.Multiselect = Value
        End Set
    End Property

    ''' <summary>
    ''' Read-only yet editable in the designer: Content serialization makes the designer emit code
    ''' that adds each column to this existing collection, and CollectionEditor supplies the grid
    ''' editor. The collection belongs to the inner dialog's browser, so edits apply to it directly.
    ''' </summary>
    <Category("Behavior"), _
     Editor(GetType(System.ComponentModel.Design.CollectionEditor), GetType(System.Drawing.Design.UITypeEditor)), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property Columns() As ExpList.ExpListColumnCollection
        Get
            Return m_filedialog.browser.Columns
        End Get
    End Property

    ''' <summary>
    ''' DisplayName shows this as "View" in the property grid, while EditorBrowsable(Never) hides
    ''' ViewStyle from code completion; get and set both go to the browser's View.
    ''' </summary>
    <Category("Appearance"), _
     DefaultValue(GetType(ExpListView), "LargeIcon"), _
     DisplayName("View"), _
     Description("Gets or sets the current view for the dialog"), _
     EditorBrowsable(EditorBrowsableState.Never)> _
    Public Property ViewStyle() As ExpListView
        Get
            Return m_filedialog.browser.View
        End Get
        Set(ByVal Value As ExpListView)
            m_filedialog.browser.View = Value
        End Set
    End Property

    <Category("Behavior"), _
     DefaultValue(True), _
     Description("Allow the user to change the available columns by activating the ColumnHeaderContextMenu.")> _
    Public Property AllowColumnChanges() As Boolean
        Get
            Return m_filedialog.browser.AllowColumnChanges
        End Get
        Set(ByVal Value As Boolean)
            m_filedialog.browser.AllowColumnChanges = Value
        End Set
    End Property

    <Category("Behavior"), _
     DefaultValue(True), _
     Description("Allow the user to rename files and folders.")> _
    Public Property AllowRename() As Boolean
        Get
            Return m_filedialog.browser.AllowRename
        End Get
        Set(ByVal Value As Boolean)
            m_filedialog.browser.AllowRename = Value
        End Set
    End Property

    <Category("Behavior"), _
     DefaultValue(True), _
     Description("Allow the user to create new folders.")> _
    Public Property AllowNewFolders() As Boolean
        Get
            Return m_filedialog.browser.AllowNewFolders
        End Get
        Set(ByVal Value As Boolean)
            m_filedialog.browser.AllowNewFolders = Value
        End Set
    End Property

    <Category("Behavior"), _
     DefaultValue(True), _
     Description("Determines whether ExpList columns can be reordered by the user.")> _
    Public Property AllowColumnReorder() As Boolean
        Get
            Return m_filedialog.browser.AllowColumnReorder
        End Get
        Set(ByVal Value As Boolean)
            m_filedialog.browser.AllowColumnReorder = Value
        End Set
    End Property

    ''' <summary>
    ''' With no DefaultValue attribute the designer has no default to compare against, so it writes
    ''' this value out for every instance; get and set map to the inner dialog's StartPosition.
    ''' </summary>
    <Category("Options"), _
     Description("Initial location for the dialog")> _
    Public Property StartLocation() As System.Windows.Forms.FormStartPosition
        Get
            Return m_filedialog.StartPosition
        End Get
        Set(ByVal Value As System.Windows.Forms.FormStartPosition)
            m_filedialog.StartPosition = Value
        End Set
    End Property

#Region " Component Designer generated code "

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Designer-facing constructor: MyClass.New runs this class's own parameterless constructor
    ''' first, so the dialog type is already set before the component joins the container that will
    ''' later dispose it.
    ''' </summary>
    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        MyClass.New()

        'Required for Windows.Forms Form Designer support
        Container.Add(Me)

    End Sub

    ''' <summary>
    ''' Both constructors pass through here, so every instance has its inner dialog switched to
    ''' DialogType.Open after InitializeComponent has created the container.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_filedialog.Type = DialogType.Open
    End Sub

    'Component overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed members are released only on an explicit Dispose; when disposing is False, as on
        ' the finalizer path, the container and inner dialog are left alone and only the base
        ' class cleanup runs.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            m_filedialog.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

#End Region

    ''' <summary>
    ''' Returns the inner dialog's result unchanged; FileName, FileNames and the selected items read
    ''' from that same dialog instance, so after this call they show what it holds.
    ''' </summary>
    Public Function ShowDialog() As System.Windows.Forms.DialogResult
        Return m_filedialog.ShowDialog()
    End Function

    ''' <summary>
    ''' Builds the DataSet through the parameterless overload, then DataSet.WriteXml creates or
    ''' overwrites the file at this path and throws if it cannot be written.
    ''' </summary>
    Public Sub SaveState(ByVal xmlFile As String)
        Dim dsConfig As DataSet = SaveState()
        dsConfig.WriteXml(xmlFile)
    End Sub

    Public Function SaveState() As DataSet
        Return m_filedialog.SaveState()
    End Function

    Public Sub SaveState(ByVal regKey As Microsoft.Win32.RegistryKey)
        m_filedialog.SaveState(regKey)
    End Sub

    ''' <summary>
    ''' Unlike the XML SaveState, the path goes straight to the inner dialog instead of being read
    ''' into a DataSet here.
    ''' </summary>
    Public Overridable Sub LoadState(ByVal xmlFile As String)
        m_filedialog.LoadState(xmlFile)
    End Sub

    ''' <summary>
    ''' Passes throwOnError = False through an overridable call, so a subclass that overrides the
    ''' two-argument overload also handles loads made through this one.
    ''' </summary>
    Public Overridable Sub LoadState(ByVal savedState As DataSet)
        LoadState(savedState, False)
    End Sub

    Public Overridable Sub LoadState(ByVal savedState As DataSet, ByVal throwOnError As Boolean)
        m_filedialog.LoadState(savedState, throwOnError)
    End Sub

    ''' <summary>
    ''' Same pattern for a registry key: throwOnError defaults to False and the call dispatches
    ''' through the overridable two-argument overload.
    ''' </summary>
    Public Overridable Sub LoadState(ByVal savedState As Microsoft.Win32.RegistryKey)
        LoadState(savedState, False)
    End Sub

    Public Overridable Sub LoadState(ByVal savedState As Microsoft.Win32.RegistryKey, ByVal throwOnError As Boolean)
        m_filedialog.LoadState(savedState, throwOnError)
    End Sub

End Class

''' <summary>
''' Same wrapper shape as OpenFileDialog, but for saving: it exposes a single FileName and an Append
''' option and has no multiselect or selected-item properties.
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
Public Class SaveFileDialog
    Inherits System.ComponentModel.Component

    ''' <summary>
    ''' Inner dialog this class forwards everything to; each instance creates its own, switches it
    ''' to DialogType.Save in the parameterless constructor and disposes it in Dispose.
    ''' </summary>
    Private m_filedialog As New FileDialog

    <Category("Behavior"), _
     DefaultValue(""), _
     Description("Filters the filetypes shown in the dialog")> _
    Public Property Filter() As String
        Get
            Return m_filedialog.Filter
        End Get
        Set(ByVal Value As String)
            m_filedialog.Filter = Value
        End Set
    End Property

    <Category("Behavior"), _
     DefaultValue(-1), _
     Description("Zero-based index for the selected filter")> _
    Public Property SelectedFilterIndex() As Integer
        Get
            Return m_filedialog.SelectedFilterIndex
        End Get
        Set(ByVal Value As Integer)
            m_filedialog.SelectedFilterIndex = Value
        End Set
    End Property

    ''' <summary>
    ''' Read-only and hidden from the property grid; it reports the name held by the inner dialog,
    ''' so read it after ShowDialog returns.
    ''' </summary>
    <Browsable(False), _
     Description("The selected file name from the Dialog")> _
    Public ReadOnly Property FileName() As String
        Get
            Return m_filedialog.FileName
        End Get
    End Property

    <Category("Behavior"), _
     DefaultValue(GetType(ExpTree.StartDir), "None"), _
     Description("The startup folder for the dialog.")> _
    Public Property StartUpDirectory() As ExpTree.StartDir
        Get
            Return m_filedialog.StartUpDirectory
        End Get
        Set(ByVal Value As ExpTree.StartDir)
            m_filedialog.StartUpDirectory = Value
        End Set
    End Property

    <Category("Behavior"), _
     DefaultValue(GetType(ExpTree.StartDir), "None"), _
     Description("The root folder for the dialog.")> _
    Public Property RootDirectory() As ExpTree.StartDir
        Get
            Return m_filedialog.RootDirectory
        End Get
        Set(ByVal Value As ExpTree.StartDir)
            m_filedialog.RootDirectory = Value
        End Set
    End Property

    <Category("Behavior"), _
     DefaultValue(False), _
     Description("Controls whether the dialog will always be the top window - use with TopMost Forms")> _
    Public Property TopMost() As Boolean
        Get
            Return m_filedialog.TopMost
        End Get
        Set(ByVal Value As Boolean)
            m_filedialog.TopMost = Value
        End Set
    End Property

    <Category("Behavior"), _
     DefaultValue(True), _
     Description("Add hidden files to the dialog.")> _
    Public Property ShowHiddenFiles() As Boolean
        Get
            Return m_filedialog.ShowHiddenFiles
        End Get
        Set(ByVal Value As Boolean)
            m_filedialog.ShowHiddenFiles = Value
        End Set
    End Property

    ''' <summary>
    ''' Get and set go to the inner dialog's Append; the extension choice described in the attribute
    ''' happens inside that dialog, not in this wrapper.
    ''' </summary>
    <Category("Behavior"), _
     DefaultValue(True), _
     Description("Whether to append a file extension if none is given. This will append the first extension in the active filter array.")> _
    Public Property Append() As Boolean
        Get
            Return m_filedialog.Append
        End Get
        Set(ByVal Value As Boolean)
            m_filedialog.Append = Value
        End Set
    End Property

    ''' <summary>
    ''' Content serialization lets the designer add columns to the browser's existing collection
    ''' even though this property has no setter.
    ''' </summary>
    <Category("Behavior"), _
     Editor(GetType(System.ComponentModel.Design.CollectionEditor), GetType(System.Drawing.Design.UITypeEditor)), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property Columns() As ExpList.ExpListColumnCollection
        Get
            Return m_filedialog.browser.Columns
        End Get
    End Property

    ''' <summary>
    ''' Shown as "View" in the grid and hidden from code completion; the value lives on the inner
    ''' dialog's browser.
    ''' </summary>
    <Category("Appearance"), _
     DefaultValue(GetType(ExpListView), "LargeIcon"), _
     DisplayName("View"), _
     Description("Gets or sets the current view for the dialog"), _
     EditorBrowsable(EditorBrowsableState.Never)> _
    Public Property ViewStyle() As ExpListView
        Get
            Return m_filedialog.browser.View
        End Get
        Set(ByVal Value As ExpListView)
            m_filedialog.browser.View = Value
        End Set
    End Property

    <Category("Behavior"), _
     DefaultValue(True), _
     Description("Allow the user to change the available columns by activating the ColumnHeaderContextMenu.")> _
    Public Property AllowColumnChanges() As Boolean
        Get
            Return m_filedialog.browser.AllowColumnChanges
        End Get
        Set(ByVal Value As Boolean)
            m_filedialog.browser.AllowColumnChanges = Value
        End Set
    End Property

    <Category("Behavior"), _
     DefaultValue(True), _
     Description("Allow the user to rename files and folders.")> _
    Public Property AllowRename() As Boolean
        Get
            Return m_filedialog.browser.AllowRename
        End Get
        Set(ByVal Value As Boolean)
            m_filedialog.browser.AllowRename = Value
        End Set
    End Property

    <Category("Behavior"), _
     DefaultValue(True), _
     Description("Allow the user to create new folders.")> _
    Public Property AllowNewFolders() As Boolean
        Get
            Return m_filedialog.browser.AllowNewFolders
        End Get
        Set(ByVal Value As Boolean)
            m_filedialog.browser.AllowNewFolders = Value
        End Set
    End Property

    <Category("Behavior"), _
     DefaultValue(True), _
     Description("Determines whether ExpList columns can be reordered by the user.")> _
    Public Property AllowColumnReorder() As Boolean
        Get
            Return m_filedialog.browser.AllowColumnReorder
        End Get
        Set(ByVal Value As Boolean)
            m_filedialog.browser.AllowColumnReorder = Value
        End Set
    End Property

    <Category("Options"), _
     Description("Initial location for the dialog")> _
    Public Property StartLocation() As System.Windows.Forms.FormStartPosition
        Get
            Return m_filedialog.StartPosition
        End Get
        Set(ByVal Value As System.Windows.Forms.FormStartPosition)
            m_filedialog.StartPosition = Value
        End Set
    End Property

#Region " Component Designer generated code "

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' MyClass.New runs the parameterless constructor of this class before the instance is added to
    ''' the container, so the Save type is set first.
    ''' </summary>
    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        MyClass.New()

        'Required for Windows.Forms Form Designer support
        Container.Add(Me)

    End Sub

    ''' <summary>
    ''' Both constructors reach this one, so every instance is a save dialog before any property is
    ''' touched.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_filedialog.Type = DialogType.Save
    End Sub

    'Component overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' On an explicit Dispose the container and inner dialog are released; on the finalizer
        ' path, where disposing is False, only the base cleanup runs.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            m_filedialog.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

#End Region

    ''' <summary>
    ''' Returns the inner dialog's result as is; FileName is read from the same instance afterwards.
    ''' </summary>
    Public Function ShowDialog() As System.Windows.Forms.DialogResult
        Return m_filedialog.ShowDialog()
    End Function

    ''' <summary>
    ''' Gets the DataSet from the parameterless SaveState and writes it to this path as XML,
    ''' replacing any existing file.
    ''' </summary>
    Public Sub SaveState(ByVal xmlFile As String)
        Dim dsConfig As DataSet = SaveState()
        dsConfig.WriteXml(xmlFile)
    End Sub

    Public Function SaveState() As DataSet
        Return m_filedialog.SaveState()
    End Function

    ''' <summary>
    ''' The registry key is passed through untouched; what gets written under it is decided by the
    ''' inner dialog.
    ''' </summary>
    Public Sub SaveState(ByVal regKey As Microsoft.Win32.RegistryKey)
        m_filedialog.SaveState(regKey)
    End Sub

    ''' <summary>
    ''' The XML path goes straight to the inner dialog's loader rather than being parsed into a
    ''' DataSet here.
    ''' </summary>
    Public Overridable Sub LoadState(ByVal xmlFile As String)
        m_filedialog.LoadState(xmlFile)
    End Sub

    ''' <summary>
    ''' throwOnError defaults to False here, and the virtual call means a subclass override of the
    ''' two-argument overload still runs.
    ''' </summary>
    Public Overridable Sub LoadState(ByVal savedState As DataSet)
        LoadState(savedState, False)
    End Sub

    Public Overridable Sub LoadState(ByVal savedState As DataSet, ByVal throwOnError As Boolean)
        m_filedialog.LoadState(savedState, throwOnError)
    End Sub

    ''' <summary>
    ''' Registry load with throwOnError False, routed through the overridable two-argument overload.
    ''' </summary>
    Public Overridable Sub LoadState(ByVal savedState As Microsoft.Win32.RegistryKey)
        LoadState(savedState, False)
    End Sub

    Public Overridable Sub LoadState(ByVal savedState As Microsoft.Win32.RegistryKey, ByVal throwOnError As Boolean)
        m_filedialog.LoadState(savedState, throwOnError)
    End Sub

End Class
