Imports Ellerix.CommonClasses.Compression
Imports System.IO
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Reflection

''' <summary>
''' Acts as a design-time extender that attaches per-component settings (group, key, property names,
''' restore and notification flags) to components under a chosen root. It saves the listed property
''' values of those components to a config file or stream, and reads them back later. The extender
''' Get/Set pairs fill _controls, a hashtable keyed by component whose Setting entries drive both
''' saving and restoring. SaveConfig reads each listed property by reflection into SettingValue
''' records and wraps them with OtherValues, AdditionalConfigs and the metadata properties in a
''' ConfigFile, then writes it with compression tried first. LoadConfig must run before
''' RestoreValues, which matches the loaded records to registered components by name and property
''' and raises events before, after and on error. The Site setter hooks designer change
''' notifications so extender properties are refreshed as components change.
''' </summary>
<ProvideProperty("ControlGroup", GetType(Component)), _
ProvideProperty("Key", GetType(Component)), _
ProvideProperty("DoNotRestoreValue", GetType(Component)), _
ProvideProperty("Enabled", GetType(Component)), _
ProvideProperty("PropertyNames", GetType(Component)), _
ProvideProperty("NotifyBeforeRestore", GetType(Component)), _
ProvideProperty("NotifyAfterRestore", GetType(Component))> _
Public Class ConfigSettingsManager
    Inherits System.ComponentModel.Component
    Implements System.ComponentModel.IExtenderProvider, ISupportInitialize

#Region " ProvidePropertys Getters/Setters"
    ''' <summary>
    ''' Raised by SetValue for any property name containing "+", leaving the receiver to apply the
    ''' value; on save GetValue stores such a property as a Hashtable of collection items mapped to
    ''' their sub-values.
    ''' </summary>
    Public Event LoadingCustomValue(ByVal theControl As Object, ByVal PropertyName As String, ByVal Values As Object)

    ''' <summary>
    ''' Returns an empty string for components never registered, so a read never dereferences a
    ''' missing _controls entry (Item would return Nothing).
    ''' </summary>
    <Category("<Config Settings Management>")> _
    Public Function GetControlGroup(ByVal Ctrl As Component) As String
        If Not _controls.ContainsKey(Ctrl) Then
            Return ""
        Else
            Return _controls.Item(Ctrl).ControlGroup
        End If
    End Function
    ''' <summary>
    ''' Null or empty values are ignored, so the designer's blank default does not register the
    ''' component and clearing the field leaves the stored group unchanged; a real value first goes
    ''' through SetEnabled(True), which guarantees the entry exists before Item is dereferenced.
    ''' </summary>
    Public Sub SetControlGroup(ByVal Ctrl As Component, ByVal value As String)
        If Not value Is Nothing AndAlso Not value = String.Empty Then
            SetEnabled(Ctrl, True)
            _controls.Item(Ctrl).ControlGroup = value
        End If
    End Sub

    <Category("<Config Settings Management>")> _
    Public Function GetKey(ByVal Ctrl As Component) As String
        If Not _controls.ContainsKey(Ctrl) Then
            Return ""
        Else
            Return _controls.Item(Ctrl).Key
        End If
    End Function
    ''' <summary>
    ''' Same rule as SetControlGroup; the key is copied into every SettingValue saved for this
    ''' component but takes no part in matching on restore.
    ''' </summary>
    Public Sub SetKey(ByVal Ctrl As Component, ByVal value As String)
        If Not value Is Nothing AndAlso Not value = String.Empty Then
            SetEnabled(Ctrl, True)
            _controls.Item(Ctrl).Key = value
        End If
    End Sub

    <Category("<Config Settings Management>"), DefaultValue(False)> _
    Public Function GetNotifyAfterRestore(ByVal Ctrl As Component) As Boolean
        If Not _controls.ContainsKey(Ctrl) Then
            Return False
        Else
            Return _controls.Item(Ctrl).NotifyAfterRestore
        End If
    End Function
    ''' <summary>
    ''' Unlike the string setters, the Boolean setters register the component on any assignment,
    ''' including False.
    ''' </summary>
    Public Sub SetNotifyAfterRestore(ByVal Ctrl As Component, ByVal value As Boolean)
        SetEnabled(Ctrl, True)
        _controls.Item(Ctrl).NotifyAfterRestore = value
    End Sub


    <Category("<Config Settings Management>"), DefaultValue(False)> _
    Public Function GetDoNotRestoreValue(ByVal Ctrl As Component) As Boolean
        If Not _controls.ContainsKey(Ctrl) Then
            Return False
        Else
            Return _controls.Item(Ctrl).DoNotRestoreValue
        End If
    End Function
    ''' <summary>
    ''' When true, RestoreValues skips the component entirely, but SaveConfig still writes its
    ''' values.
    ''' </summary>
    Public Sub SetDoNotRestoreValue(ByVal Ctrl As Component, ByVal value As Boolean)
        SetEnabled(Ctrl, True)
        _controls.Item(Ctrl).DoNotRestoreValue = value
    End Sub

    <Category("<Config Settings Management>"), DefaultValue(False)> _
    Public Function GetNotifyBeforeRestore(ByVal Ctrl As Component) As Boolean
        If Not _controls.ContainsKey(Ctrl) Then
            Return False
        Else
            Return _controls.Item(Ctrl).NotifyBeforeRestore
        End If
    End Function
    ''' <summary>
    ''' When true, RestoreValues raises BeforeRestoreProperty for each matched value, and a handler
    ''' can cancel that single property through the ByRef Cancel argument.
    ''' </summary>
    Public Sub SetNotifyBeforeRestore(ByVal Ctrl As Component, ByVal value As Boolean)
        SetEnabled(Ctrl, True)
        _controls.Item(Ctrl).NotifyBeforeRestore = value
    End Sub

    ''' <summary>
    ''' Enabled has no stored flag of its own; it is simply whether the component has an entry in
    ''' _controls.
    ''' </summary>
    <Category("<Config Settings Management>"), DefaultValue(False)> _
    Public Function GetEnabled(ByVal Ctrl As Object) As Boolean
        Return _controls.ContainsKey(Ctrl)
    End Function
    ''' <summary>
    ''' Every setter funnels through here. Enabling an already registered component keeps its
    ''' existing Setting, while disabling removes the entry, so all its values are lost and
    ''' re-enabling starts from Setting defaults.
    ''' </summary>
    Public Sub SetEnabled(ByVal Ctrl As Component, ByVal value As Boolean)
        If value Then
            If Not _controls.ContainsKey(Ctrl) Then
                _controls.Add(Ctrl, New Setting)
            End If
        Else
            If _controls.ContainsKey(Ctrl) Then
                _controls.Remove(Ctrl)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unregistered components give Nothing, while a registered component with no names gives the
    ''' empty array that Setting starts with.
    ''' </summary>
    <Category("<Config Settings Management>"), TypeConverterAttribute(GetType(StringArrayTypeConverter))> _
    Public Function GetPropertyNames(ByVal Ctrl As Component) As String()
        If Not _controls.ContainsKey(Ctrl) Then
            Return Nothing
        Else
            Return _controls.Item(Ctrl).PropertyNames
        End If
    End Function
    ''' <summary>
    ''' Names may be plain ("Text"), a dotted path ("Location.X") or a "+" pattern ("Items+Text"),
    ''' all resolved by GetValue and SetValue; a null or empty array is ignored, just as in the
    ''' string setters.
    ''' </summary>
    Public Sub SetPropertyNames(ByVal Ctrl As Component, ByVal value As String())
        If Not value Is Nothing AndAlso value.Length > 0 Then
            SetEnabled(Ctrl, True)
            _controls.Item(Ctrl).PropertyNames = value
        End If
    End Sub

    ''' <summary>
    ''' Me.New runs InitializeComponent first; adding to the container ties this component's
    ''' disposal to that container.
    ''' </summary>
    Public Sub New(ByVal Container As IContainer)
        Me.New()
        Container.Add(Me)

    End Sub
    ''' <summary>
    ''' The designer assigns the site. Handlers are removed from the old site's change service
    ''' before the switch and added to the new one afterwards, so they are never left on a stale
    ''' service.
    ''' </summary>
    Public Overrides Property Site() As ISite
        Get
            Return MyBase.Site
        End Get
        Set(ByVal value As ISite)
            ClearChangeNotifications()
            MyBase.Site = value
            _changeService = CType(GetService(GetType(IComponentChangeService)), IComponentChangeService)
            RegisterChangeNotifications()
        End Set
    End Property
    ''' <summary>
    ''' Runs while MyBase.Site is still the old site, so GetService finds the old service; with no
    ''' site it yields Nothing and nothing is removed.
    ''' </summary>
    Private Sub ClearChangeNotifications()
        _changeService = CType(GetService(GetType(IComponentChangeService)), IComponentChangeService)
        If Not (_changeService Is Nothing) Then
            RemoveHandler _changeService.ComponentAdded, AddressOf OnComponentAddedRemoved
            RemoveHandler _changeService.ComponentRemoved, AddressOf OnComponentAddedRemoved
            RemoveHandler _changeService.ComponentChanged, AddressOf OnComponentChanged
        End If
    End Sub
    ''' <summary>
    ''' Each call adds another set of handlers to the captured service, so calling it again without
    ''' ClearChangeNotifications makes every notification arrive twice.
    ''' </summary>
    Public Sub RegisterChangeNotifications()
        If Not (_changeService Is Nothing) Then
            AddHandler _changeService.ComponentChanged, AddressOf OnComponentChanged
            AddHandler _changeService.ComponentAdded, AddressOf OnComponentAddedRemoved
            AddHandler _changeService.ComponentRemoved, AddressOf OnComponentAddedRemoved
        End If
    End Sub

    ''' <summary>
    ''' TypeDescriptor.Refresh drops cached property data so the designer asks CanExtend again and
    ''' shows or hides the extender properties; the manager itself is skipped because CanExtend
    ''' always rejects it.
    ''' </summary>
    Public Sub OnComponentAddedRemoved(ByVal sender As Object, ByVal CE As System.ComponentModel.Design.ComponentEventArgs)
        If Not CE.Component Is Me Then
            TypeDescriptor.Refresh(CE.Component)
        End If
    End Sub
    ''' <summary>
    ''' Refreshing on change covers cases such as a control being moved under or out of RootControl,
    ''' which alters the CanExtend result for it.
    ''' </summary>
    Public Sub OnComponentChanged(ByVal sender As Object, ByVal CE As System.ComponentModel.Design.ComponentChangedEventArgs)
        If Not CE.Component Is Me Then
            TypeDescriptor.Refresh(CE.Component)
        End If
    End Sub

    Private _changeService As IComponentChangeService
#End Region

    ''' <summary>
    ''' PropertiesAlreadyRestored already contains the property just restored, because
    ''' AddRestoredPropertyName runs before the event is raised.
    ''' </summary>
    Public Event AfterRestoreProperty(ByVal theControl As Object, ByVal PropertyName As String, ByVal RestoredValue As Object, ByVal PropertiesAlreadyRestored() As String)
    ''' <summary>
    ''' PropertiesAlreadyRestored here excludes the property being offered; setting Cancel to True
    ''' skips only this value, and later properties are still restored.
    ''' </summary>
    Public Event BeforeRestoreProperty(ByRef Cancel As Boolean, ByVal theControl As Object, ByVal PropertyName As String, ByVal CurrentValue As Object, ByVal ValueToRestore As Object, ByVal PropertiesAlreadyRestored() As String)
    ''' <summary>
    ''' Raised when SetValue throws; the exception goes no further, and the restore loop carries on
    ''' with the next saved value.
    ''' </summary>
    Public Event ErrorRestoringProperty(ByVal Ex As Exception, ByVal theControl As Object, ByVal PropertyName As String, ByVal Value As Object, ByVal PropertiesAlreadyRestored() As String)
    ''' <summary>
    ''' Maps each extended component (the key) to its Setting; presence of a key is what makes a
    ''' component enabled.
    ''' </summary>
    Private _controls As New SettingItems

    ''' <summary>
    ''' One serialized record per saved property value; on restore only ControlName and PropertyName
    ''' are used for matching, each compared case-insensitively.
    ''' </summary>
    <Serializable()> _
    Public Class SettingValue

        Public Sub New(ByVal controlValue As Object, ByVal controlName As String, ByVal propertyName As String, ByVal ControlGroup As String, ByVal Key As String)
            _controlValue = controlValue
            _controlName = controlName
            _propertyName = propertyName
            _controlGroup = ControlGroup
            _key = Key
        End Sub
        Private _controlValue As Object
        Private _controlName As String
        Private _propertyName As String
        Private _controlGroup As String
        Private _key As String

        Public Property ControlValue() As Object
            Get
                Return _controlValue
            End Get
            Set(ByVal value As Object)
                _controlValue = value
            End Set
        End Property


        Public Property ControlName() As String
            Get
                Return _controlName
            End Get
            Set(ByVal value As String)
                _controlName = value
            End Set
        End Property

        Public Property PropertyName() As String
            Get
                Return _propertyName
            End Get
            Set(ByVal value As String)
                _propertyName = value
            End Set
        End Property

        Public Property ControlGroup() As String
            Get
                Return _controlGroup
            End Get
            Set(ByVal value As String)
                _controlGroup = value
            End Set
        End Property

        Public Property Key() As String
            Get
                Return _key
            End Get
            Set(ByVal value As String)
                _key = value
            End Set
        End Property
    End Class
#Region "Extender Provider"
    ''' <summary>
    ''' Only CanExtend reads this; when it is Nothing, no component can pass the root or ancestor
    ''' checks.
    ''' </summary>
    Private _rootControl As Component
    Private _encryptionKey As String
    Private _encryptConfig As Boolean
    Private _configFile As String
    ''' <summary>
    ''' An arbitrary object carried through the save unchanged and replaced by the loaded value in
    ''' LoadConfig.
    ''' </summary>
    Private _otherValues As Object
    ''' <summary>
    ''' LoadConfig replaces this with the collection read from the file, so a reference a caller
    ''' kept to the previous collection no longer reaches the saved data.
    ''' </summary>
    Private _additionalConfigs As New ConfigStreamCollection()
    ''' <summary>
    ''' Per-component extender state. The strings start empty and PropertyNames starts as an empty
    ''' array, so a freshly enabled component contributes nothing to a save until names are set.
    ''' </summary>
    Public Class Setting
        Private _controlGroup As String = String.Empty
        Public Property ControlGroup() As String
            Get
                Return _controlGroup
            End Get
            Set(ByVal value As String)
                _controlGroup = value
            End Set
        End Property
        Private _key As String = String.Empty
        Public Property Key() As String
            Get
                Return _key
            End Get
            Set(ByVal value As String)
                _key = value
            End Set
        End Property

        Private _doNotRestoreValue As Boolean
        Public Property DoNotRestoreValue() As Boolean
            Get
                Return _doNotRestoreValue
            End Get
            Set(ByVal value As Boolean)
                _doNotRestoreValue = value
            End Set
        End Property

        Private _notifyBeforeRestore As Boolean
        Public Property NotifyBeforeRestore() As Boolean
            Get
                Return _notifyBeforeRestore
            End Get
            Set(ByVal value As Boolean)
                _notifyBeforeRestore = value
            End Set
        End Property
        Private _propertyNames As String() = {}
        Public Property PropertyNames() As String()
            Get
                Return _propertyNames
            End Get
            Set(ByVal value As String())
                _propertyNames = value
            End Set
        End Property

        Private _notifyAfterRestore As Boolean
        Public Property NotifyAfterRestore() As Boolean
            Get
                Return _notifyAfterRestore
            End Get
            Set(ByVal value As Boolean)
                _notifyAfterRestore = value
            End Set
        End Property

        ''' <summary>
        ''' Filled only during RestoreValues and never cleared in this code, so a second
        ''' RestoreValues call lists each name again.
        ''' </summary>
        Private _restoredProperties As New ArrayList
        ''' <summary>
        ''' Each read builds a new String array, so event handlers receive a snapshot that later
        ''' restores do not change.
        ''' </summary>
        Public ReadOnly Property RestoredProperties() As String()
            Get
                Return _restoredProperties.ToArray(GetType(System.String))
            End Get
        End Property

        ''' <summary>
        ''' Friend, so only code in this assembly appends; RestoreValues calls it after SetValue
        ''' returns without throwing.
        ''' </summary>
        Friend Sub AddRestoredPropertyName(ByVal PropertyName As String)
            _restoredProperties.Add(PropertyName)
        End Sub
    End Class
    ''' <summary>
    ''' Typed Hashtable wrapper. Hashtable.Add throws on a duplicate key, which SetEnabled avoids by
    ''' checking ContainsKey first.
    ''' </summary>
    Public Class SettingItems
        Inherits Hashtable
        Public Sub New()
            MyBase.New()
        End Sub


        Public Sub Add(ByVal ItemClassKey As Object, ByVal ItemClassValue As Setting)
            MyBase.Add(ItemClassKey, ItemClassValue)
        End Sub
        ''' <summary>
        ''' A missing key yields Nothing, as with Hashtable, which is why every getter above checks
        ''' ContainsKey before using the result.
        ''' </summary>
        Default Public Shadows Property Item(ByVal ItemClassKey As Object) As Setting
            Get
                Return MyBase.Item(ItemClassKey)
            End Get
            Set(ByVal Value As Setting)
                MyBase.Item(ItemClassKey) = Value
            End Set
        End Property

        Public Overloads Function Clone() As SettingItems
            Return CType(MyBase.Clone, SettingItems)
        End Function

        Public Overloads Function ContainsValue(ByVal ItemClassValue As Setting) As Boolean
            Return MyBase.ContainsValue(ItemClassValue)
        End Function

        ''' <summary>
        ''' This overload has the MoveNext/Current pattern, so For Each written directly over a
        ''' SettingItems gets Setting values from Current rather than DictionaryEntry objects.
        ''' </summary>
        Public Overloads Function GetEnumerator() As SettingItemsEnumerator
            Return (New SettingItemsEnumerator(Me))
        End Function


        'New nested class to strongly type for ItemClass object in Current
        Public Class SettingItemsEnumerator
            Implements IDictionaryEnumerator
            ''' <summary>
            ''' All members delegate to the underlying Hashtable enumerator; this class only adds
            ''' the typed Current.
            ''' </summary>
            Private _baseEnumerator As IDictionaryEnumerator

            Public Sub New(ByVal setMappings As SettingItems)
                MyBase.New()
                _baseEnumerator = CType(setMappings, IDictionary).GetEnumerator()
            End Sub
            Public ReadOnly Property Key() As Object Implements IDictionaryEnumerator.Key
                Get
                    Return _baseEnumerator.Key
                End Get
            End Property
            Public ReadOnly Property Value() As Object Implements IDictionaryEnumerator.Value
                Get
                    Return _baseEnumerator.Value
                End Get
            End Property
            Public ReadOnly Property Entry() As DictionaryEntry Implements IDictionaryEnumerator.Entry
                Get
                    Return _baseEnumerator.Entry
                End Get
            End Property
            ''' <summary>
            ''' Casts the entry's value to Setting, while the IEnumerator.Current implementation
            ''' below passes on the base enumerator's item, which for a Hashtable is a
            ''' DictionaryEntry.
            ''' </summary>
            Public ReadOnly Property Current() As Setting
                Get
                    Return CType(_baseEnumerator.Value, Setting)
                End Get
            End Property
            Private ReadOnly Property IEnumerator_Current() As Object Implements IEnumerator.Current
                Get
                    Return _baseEnumerator.Current
                End Get
            End Property
            Public Function MoveNext() As Boolean
                Return _baseEnumerator.MoveNext()
            End Function
            ''' <summary>
            ''' Both MoveNext methods advance the same base enumerator, so mixing them skips
            ''' entries.
            ''' </summary>
            Public Function IEnumerator_MoveNext() As Boolean Implements IEnumerator.MoveNext
                Return _baseEnumerator.MoveNext()
            End Function
            Public Sub Reset()
                _baseEnumerator.Reset()
            End Sub
            Public Sub IEnumerator_Reset() Implements IEnumerator.Reset
                _baseEnumerator.Reset()
            End Sub

        End Class 'Items ItemCollectionEnumerator Class

    End Class 'Items ItemCollection Class

#End Region

    ''' <summary>
    ''' Excludes other managers, accepts RootControl itself, and otherwise walks up late-bound
    ''' Parent links until it reaches RootControl or Nothing. For example, with RootControl = Form,
    ''' a TextBox inside a Panel on that Form passes via TextBox.Parent = Panel and Panel.Parent =
    ''' Form. An object with no Parent member throws on the first lookup, which is caught and leaves
    ''' ancestor as Nothing. Falling out of the loop returns the default False.
    ''' </summary>
    Public Overloads Function CanExtend(ByVal extendee As Object) As Boolean Implements System.ComponentModel.IExtenderProvider.CanExtend
        If TypeOf extendee Is ConfigSettingsManager Then
            Return False
        ElseIf extendee Is _rootControl Then
            Return True
        Else
            Dim ancestor As Object = Nothing
            Try
                ancestor = extendee.parent
            Catch ex As Exception

            End Try
            While ancestor IsNot Nothing
                If _rootControl Is ancestor Then
                    Return True
                End If
                ancestor = ancestor.parent
            End While
        End If
    End Function
    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        'Can Not Load Values here, because when called within Form_Load
        'ALL controls have already called Form_Load & been set

    End Sub

    Private components As System.ComponentModel.IContainer

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub


    ''' <summary>
    ''' The designer container is disposed only on an explicit Dispose (disposing = True), not
    ''' during finalization.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region " Component Designer generated code "

    'Required by the Component Designer
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container

    End Sub

#End Region

#Region "Config File Properties & Methods"
    ''' <summary>
    ''' Changing this does not refresh the designer by itself; the new scope shows up once
    ''' TypeDescriptor is refreshed for the affected components.
    ''' </summary>
    <Category("<Usage>"), Description("The RootControl defines which controls are extended.  Only control whose parent (or recursive parent) is this control will be extended")> _
    Public Property RootControl() As Component
        Get
            Return _rootControl
        End Get
        Set(ByVal value As Component)
            _rootControl = value
        End Set
    End Property

    <Category("<Usage>"), Description("Defines the key used to encrypt the saved values.  Only used if EncryptConfig=True")> _
    Public Property EncryptionKey() As String
        Get
            Return _encryptionKey
        End Get
        Set(ByVal value As String)
            _encryptionKey = value
        End Set
    End Property

    <Category("<Usage>"), Description("When true, uses the EncryptionKey to encrypt the values collected when SaveSettings is called")> _
    Public Property EncryptConfig() As Boolean
        Get
            Return _encryptConfig
        End Get
        Set(ByVal value As Boolean)
            _encryptConfig = value
        End Set
    End Property

    ''' <summary>
    ''' SaveConfig(FileName) and LoadConfig overwrite this whenever a non-empty name is passed to
    ''' them, and the save falls back to a default path when it is still empty.
    ''' </summary>
    <Category("<Usage>"), Description("The location and filename of the configuration file.  It is better to dynamically set this property via code.")> _
    Public Property ConfigFile() As String
        Get
            Return _configFile
        End Get
        Set(ByVal value As String)
            _configFile = value
        End Set
    End Property

    <Browsable(False)> _
    Public Property OtherValues() As Object
        Get
            Return _otherValues
        End Get
        Set(ByVal value As Object)
            _otherValues = value
        End Set
    End Property
    <Browsable(False)> _
    Public ReadOnly Property AdditionalConfigs() As ConfigStreamCollection
        Get
            Return _additionalConfigs
        End Get
    End Property


    ''' <summary>
    ''' Returns the live hashtable rather than a copy, so changes made through it change what is
    ''' saved and restored.
    ''' </summary>
    Public ReadOnly Property ExtendedControls() As SettingItems
        Get
            Return _controls
        End Get
    End Property

    ''' <summary>
    ''' Set by SerializeIt on every save and by DeserializeIt on every load; RestoreValues reads it,
    ''' so it must be filled by one of those first.
    ''' </summary>
    <Browsable(False)> _
    Public Property ConfigFileInfo() As ConfigFile
        Get
            Return _configFileInfo
        End Get
        Set(ByVal value As ConfigFile)
            _configFileInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Lets the property grid edit ProductVersion as text. For example, "1.2.3" becomes New
    ''' Version("1.2.3"), an empty string becomes Nothing, and Nothing is shown as "". The Version
    ''' constructor throws on text it cannot parse.
    ''' </summary>
    Private Class VersionConverter
        Inherits System.ComponentModel.ExpandableObjectConverter
        Public Overloads Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
            ' A null source type is accepted as well, matching ConvertFrom's handling of a Nothing
            ' value.
            If sourceType Is GetType(System.String) OrElse sourceType Is Nothing Then
                Return True
            Else
                Return MyBase.CanConvertFrom(context, sourceType)
            End If
        End Function
        Public Overloads Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
            If TypeOf (value) Is System.String Then
                ' value.length is resolved late-bound on the String, which is known to be a String
                ' from the check above.
                If value.length = 0 Then
                    Return Nothing
                Else
                    Return New System.Version(CType(value, String))
                End If
            ElseIf value Is Nothing Then
                Return Nothing
            Else
                Return MyBase.ConvertFrom(context, culture, value)
            End If
        End Function
        Public Overloads Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
            If destinationType Is GetType(System.String) AndAlso TypeOf (value) Is System.Version Then
                Return CType(value, System.Version).ToString
            ElseIf destinationType Is GetType(System.String) AndAlso value Is Nothing Then
                Return ""
            Else
                Return MyBase.ConvertTo(context, culture, value, destinationType)
            End If
        End Function
    End Class
    Private _companyName As String
    <Category("<MetaData>"), _
    Description("The name of the company that should be associated with the config file.")> _
    Public Property CompanyName() As String
        Get
            Return _companyName
        End Get
        Set(ByVal value As String)
            _companyName = value
        End Set
    End Property

    Private _productName As String
    <Category("<MetaData>"), _
    Description("The name of the product that should be associated with the config file.")> _
    Public Property ProductName() As String
        Get
            Return _productName
        End Get
        Set(ByVal value As String)
            _productName = value
        End Set
    End Property

    ''' <summary>
    ''' Attached to the ConfigFile metadata on every save; edited through VersionConverter.
    ''' </summary>
    Private _productVersion As System.Version
    <Category("<MetaData>"), _
    Description("The version number of the product that uses the config file."), _
    System.ComponentModel.TypeConverter(GetType(ConfigSettingsManager.VersionConverter))> _
    Public Property ProductVersion() As Version
        Get
            Return _productVersion
        End Get
        Set(ByVal value As Version)
            _productVersion = value
        End Set
    End Property

    Private _subVersionString As String
    <Category("<MetaData>"), _
    Description("A custom string that can be used to identify different versions of a product.")> _
    Public Property SubVersionString() As String
        Get
            Return _subVersionString
        End Get
        Set(ByVal value As String)
            _subVersionString = value
        End Set
    End Property

#End Region

#Region "Save Values"

    ''' <summary>
    ''' Resolves the target path, serializes through SaveConfig(), then writes compressed bytes and
    ''' falls back to raw bytes if compressing or writing fails. Returns False on any failure that
    ''' escapes both attempts. For example, when SaveConfig() returns Nothing, setting Position
    ''' throws, the fallback's ToArray throws in turn, and the outer Catch returns False.
    ''' </summary>
    Public Function SaveConfig(ByVal FileName As String) As Boolean
        Try
            ' In VB, Nothing compares equal to String.Empty, so both a null argument and an unset
            ' _configFile are treated as empty here.
            If FileName <> String.Empty Then _configFile = FileName
            ' The default is settings.config under the user's ApplicationData folder.
            If _configFile = String.Empty Then _configFile = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "settings.config")

            Dim Configstream As MemoryStream = SaveConfig()
            Try
                Configstream.Position = 0
                Dim Compressedstream As New System.IO.BinaryReader(SevenZipHelper.Compress(Configstream))
                ' Rewinds the stream returned by the compressor so that ReadBytes copies it from
                ' its first byte.
                Compressedstream.BaseStream.Position = 0
                File.WriteAllBytes(_configFile, Compressedstream.ReadBytes(CInt(Compressedstream.BaseStream.Length)))
            Catch ex As Exception
                ' These uncompressed bytes are still readable, because DeserializeIt falls back to
                ' raw deserialization when decompression fails.
                File.WriteAllBytes(_configFile, Configstream.ToArray)
            End Try
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Collects one SettingValue per non-Nothing property value of every registered component,
    ''' including those marked DoNotRestoreValue. SerializeIt also replaces _configFileInfo as a
    ''' side effect. Any exception, such as a component with no Name member for the late-bound
    ''' C.name, makes the whole method return Nothing.
    ''' </summary>
    Public Function SaveConfig() As MemoryStream
        Try
            Dim settingValues As New ArrayList()

            ' C is inferred as Object, so C.name and the GetValue and SetValue calls on it are
            ' resolved late-bound.
            For Each C In _controls.Keys
                Dim Properties() As String = _controls.Item(C).PropertyNames
                For Each propName As String In Properties
                    Dim varValue As Object = GetValue(C, propName)
                    ' Values that read as Nothing are not saved, so on restore those properties
                    ' keep whatever value they currently hold.
                    If Not varValue Is Nothing Then
                        settingValues.Add(New SettingValue(varValue, C.name, propName, _controls.Item(C).ControlGroup, _controls.Item(C).Key))
                    End If
                Next propName
            Next C

            Return SerializeIt(settingValues, _otherValues, _additionalConfigs)
        Catch e As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Resolves a property path against the public properties of Ctrl, matching names
    ''' case-insensitively at each step, and returns Nothing when the name is empty or nothing
    ''' matches. A "+" or "." counts only past the first character (IndexOf &gt; 0), so a leading
    ''' one falls through to a plain name lookup.
    ''' </summary>
    Private Function GetValue(ByVal Ctrl As Object, ByVal PropertyName As String) As Object
        If PropertyName Is Nothing OrElse PropertyName = String.Empty Then
            Return Nothing
        ElseIf PropertyName.IndexOf("+") > 0 Then
            'This is a special case.
            'Loading of value must be handled by the control (See ListBox Control as an example)
            Dim AfterPlus As String = PropertyName.Split(("+").ToCharArray, 2)(1)
            Dim BeforePlus As String = PropertyName.Split(("+").ToCharArray, 2)(0)
            Dim htblItems As New Hashtable
            For Each pI As PropertyInfo In Ctrl.GetType.GetProperties
                If String.Compare(pI.Name, BeforePlus, True) = 0 Then
                    For Each item In CType(pI.GetValue(Ctrl, Nothing), IEnumerable)
                        ' Items are the Hashtable keys, so items that are Equal collapse into one
                        ' entry holding the last value read.
                        htblItems(item) = GetValue(item, AfterPlus)
                    Next item
                    Return htblItems
                End If
            Next pI

        ElseIf PropertyName.IndexOf(".") > 0 Then
            'Loading of value MAY be able to be handled with recursive call to itself
            Dim AfterSplit As String = PropertyName.Split((".").ToCharArray, 2)(1)
            ' Only the first segment is needed here; the remainder comes from the two-part split
            ' above and is resolved by recursion, e.g. "Font.Size" reads Font and then Size on
            ' that Font.
            Dim BeforeSplit As String = PropertyName.Split(".")(0)
            For Each pI As PropertyInfo In Ctrl.GetType.GetProperties
                If String.Compare(pI.Name, BeforeSplit, True) = 0 Then
                    Dim objPI As Object = pI.GetValue(Ctrl, Nothing)
                    Return GetValue(objPI, AfterSplit)
                End If
            Next pI
        Else
            For Each pI As PropertyInfo In Ctrl.GetType.GetProperties
                If String.Compare(pI.Name, PropertyName, True) = 0 Then
                    Return pI.GetValue(Ctrl, Nothing)
                End If
            Next pI
        End If

    End Function

    ''' <summary>
    ''' Returns True only when a final plain property is written; the "+" branch raises
    ''' LoadingCustomValue and returns the default False, as does a name with no matching property.
    ''' Ctrl is ByRef so that a structure reached along a dotted path is changed in its own box and
    ''' can be written back by the caller level.
    ''' </summary>
    Private Function SetValue(ByRef Ctrl As Object, ByVal PropertyName As String, ByVal Value As Object) As Boolean
        ' Any "+" at all, even in first position, routes the value to the LoadingCustomValue event
        ' instead of reflection.
        If PropertyName.IndexOf("+") >= 0 Then
            'This is a special case and this property name was setup manually
            'Loading of value must be handled by the control (See ListBox Control as an example)
            RaiseEvent LoadingCustomValue(Ctrl, PropertyName, Value)
        ElseIf PropertyName.IndexOf(".") >= 0 Then
            'Loading of value MAY be able to be handled with recursive call to itself
            Dim AfterSplit As String = PropertyName.Split((".").ToCharArray, 2)(1)
            Dim BeforeSplit As String = PropertyName.Split(".")(0)
            For Each pI As PropertyInfo In Ctrl.GetType.GetProperties
                If String.Compare(pI.Name, BeforeSplit, True) = 0 Then
                    Dim objPI As Object = pI.GetValue(Ctrl, Nothing)
                    Dim blnSet As Boolean = SetValue(objPI, AfterSplit, Value)
                    ' Needed for structure properties. For "Location.X", Location yields a boxed
                    ' Point, the recursion sets X inside that box, and this line writes the box
                    ' back to the control; without it the change would be made only to a copy.
                    If pI.PropertyType.IsValueType AndAlso pI.CanWrite Then pI.SetValue(Ctrl, objPI, Nothing)
                    Return blnSet
                End If
            Next pI
        Else
            For Each pI As PropertyInfo In Ctrl.GetType.GetProperties
                If String.Compare(pI.Name, PropertyName, True) = 0 Then
                    ' A structure (passed ByRef above) is set in its own box; passing it As Object would set a copy.
                    Dim boxed As ValueType = TryCast(Ctrl, ValueType)
                    If boxed IsNot Nothing Then pI.SetValue(boxed, Value, Nothing) Else pI.SetValue(Ctrl, Value, Nothing)
                    Return True
                End If
            Next pI
        End If

    End Function

#End Region

#Region "Load Values"

    ''' <summary>
    ''' Reads and deserializes the file, then replaces the loaded values, OtherValues and
    ''' AdditionalConfigs. It applies nothing to components, so RestoreValues must be called
    ''' afterwards. Errors from DeserializeIt, including a missing file, are not caught here.
    ''' </summary>
    Public Sub LoadConfig(Optional ByVal ConfigFile As String = "")
        If ConfigFile <> "" Then _configFile = ConfigFile
        _configFileInfo = DeserializeIt()
        ' Copies the saved SettingValue list from the loaded ConfigFile into the typed array
        ' exposed by LoadedValues.
        _loadedValues = _configFileInfo.Item("").ToArray(GetType(SettingValue))
        _otherValues = _configFileInfo.OtherValues
        _additionalConfigs = ConfigFileInfo.AdditionalConfigs
    End Sub

    ''' <summary>
    ''' No decompression is tried on this path, so the stream must hold raw serialized data such as
    ''' SaveConfig() returns, not the compressed bytes written to a file.
    ''' </summary>
    Public Sub LoadConfig(ByVal ConfigStream As MemoryStream)
        _configFileInfo = DeserializeIt(ConfigStream)
        _loadedValues = _configFileInfo.Item("").ToArray(GetType(SettingValue))
        _otherValues = _configFileInfo.OtherValues
        _additionalConfigs = _configFileInfo.AdditionalConfigs
    End Sub

    ''' <summary>
    ''' Each registered component not marked DoNotRestoreValue is handled, taking its PropertyNames
    ''' in order. For each name the method scans all saved values, so the cost is components × names
    ''' × saved values. Saved values for unlisted properties or unknown names are ignored, and a
    ''' duplicate saved entry is applied once per copy.
    ''' </summary>
    Public Sub RestoreValues()
        Dim settingValues As ArrayList = _configFileInfo.Item("")
        For Each C In _controls.Keys
            If Not _controls.Item(C).DoNotRestoreValue Then
                Dim Properties() As String = _controls.Item(C).PropertyNames
                For Each propName As String In Properties
                    For Each Setting As SettingValue In settingValues
                        ' Matching uses the component's Name only, not Key or ControlGroup, so two
                        ' registered components with the same name both receive the value.
                        If String.Compare(Setting.ControlName, C.name, True) = 0 AndAlso String.Compare(Setting.PropertyName, propName, True) = 0 Then
                            Dim blnCancel As Boolean = False
                            If _controls.Item(C).NotifyBeforeRestore Then
                                ' The current value is read live through GetValue, so a handler
                                ' can compare it with ValueToRestore before deciding to cancel.
                                RaiseEvent BeforeRestoreProperty(blnCancel, C, Setting.PropertyName, GetValue(C, Setting.PropertyName), Setting.ControlValue, _controls.Item(C).RestoredProperties)
                            End If
                            If Not blnCancel Then
                                Try
                                    ' SetValue's Boolean result is not checked, so a name that
                                    ' matched no property, or a "+" name passed to
                                    ' LoadingCustomValue, is still recorded as restored and can
                                    ' raise AfterRestoreProperty.
                                    SetValue(C, Setting.PropertyName, Setting.ControlValue)
                                    _controls.Item(C).AddRestoredPropertyName(Setting.PropertyName)
                                    If _controls.Item(C).NotifyAfterRestore Then
                                        RaiseEvent AfterRestoreProperty(C, Setting.PropertyName, Setting.ControlValue, _controls.Item(C).RestoredProperties)
                                    End If
                                Catch ex As Exception
                                    RaiseEvent ErrorRestoringProperty(ex, C, Setting.PropertyName, Setting.ControlValue, _controls.Item(C).RestoredProperties)
                                End Try
                            End If
                        End If
                    Next Setting
                Next propName
            End If
        Next C

    End Sub

#End Region

#Region "Serialization Stuff"

    ''' <summary>
    ''' The first attempt decompresses and deserializes. Any failure there, including the inner
    ''' wrapped exception, drops into the outer Catch, which rewinds and deserializes the file as
    ''' raw bytes, so only the raw attempt's error is reported. A missing file throws from the
    ''' FileStream constructor before either attempt.
    ''' </summary>
    Private Function DeserializeIt() As ConfigFile
        Dim binaryFormat As New BinaryFormatter With {.Binder = New ExpectedTypesBinder}
        Using SerialStream As New FileStream(_configFile, FileMode.Open)
            SerialStream.Position = 0
            Try
                Dim Decompressed As Stream = SevenZipHelper.Decompress(SerialStream)
                Decompressed.Position = 0
                Try
                    DeserializeIt = CType(binaryFormat.Deserialize(Decompressed), ConfigFile)
                Catch ex As Exception
                    Throw New Exception("Could not deserialize the configuration file.", ex)
                End Try
            Catch ex As Exception
                Try
                    ' Rewinding is required because Decompress has already read from the file
                    ' stream.
                    SerialStream.Position = 0
                    DeserializeIt = CType(binaryFormat.Deserialize(SerialStream), ConfigFile)
                Catch ex2 As Exception
                    Throw New Exception("Could not deserialize the configuration file.", ex2)
                End Try
            End Try
        End Using
    End Function

    Private Function DeserializeIt(ByVal ConfigStream As MemoryStream) As ConfigFile
        Dim binaryFormat As New BinaryFormatter With {.Binder = New ExpectedTypesBinder}
        Try
            ' Seeks to the start first, so a stream just written or partly read by the caller
            ' still deserializes from its beginning.
            ConfigStream.Seek(0, SeekOrigin.Begin)
            Return CType(binaryFormat.Deserialize(ConfigStream), ConfigFile)
        Catch ex As Exception
            Throw New Exception("Could not deserialize the configuration file.", ex)
        End Try
    End Function

    ''' <summary>
    ''' Builds a new ConfigFile on every save and copies the metadata properties at that moment, so
    ''' later metadata edits appear only in the next save. Replacing _configFileInfo means
    ''' RestoreValues after a save applies the values just saved.
    ''' </summary>
    Private Function SerializeIt(ByVal values As Object, ByVal OtherValues As Object, ByVal additionalConfigs As ConfigStreamCollection) As Stream
        _configFileInfo = New ConfigFile(_configFile, values, OtherValues, additionalConfigs)
        _configFileInfo.CompanyName = _companyName
        _configFileInfo.ProductName = _productName
        _configFileInfo.ProductVersion = _productVersion
        _configFileInfo.SubVersionString = _subVersionString
        Return _configFileInfo.Save()
    End Function


    Private _configFileInfo As ConfigFile

    ''' <summary>
    ''' Hidden from designer serialization so it is never written into generated code; it is Nothing
    ''' until LoadConfig has run.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property LoadedValues() As SettingValue()
        Get
            Return _loadedValues
        End Get
    End Property
    Private _loadedValues() As SettingValue
#End Region

End Class
