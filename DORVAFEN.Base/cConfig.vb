Imports System.Data
Imports System.IO
Imports System.Xml
Imports Newtonsoft.Json
Imports DORVAFEN.Text

Imports System.Reflection
Imports System.Runtime.CompilerServices

''' <summary>
''' Configfile Access
''' </summary>
''' <remarks></remarks>
Public Class cConfig

    Public Class cConfigProperty

        Public Sub New(ByVal PropertyName As String, ByVal PropertyValue As String, Optional ByVal PropertyFlags As Integer = 0)
            _PropertyName = PropertyName
            _PropertyValue = PropertyValue
            _PropertyFlags = PropertyFlags
        End Sub 'New

        Private _PropertyName, _PropertyValue As String
        Private _PropertyFlags As Integer 'Flags: must be MOD 8 == 0

        Const vbQuote As Char = ControlChars.Quote

        Public Property PropertyValue() As String
            Get
                Return _PropertyValue
            End Get
            Set(ByVal Value As String)
                _PropertyValue = Value
            End Set
        End Property 'PropertyValue

        Public Property PropertyName() As String
            Get
                Return _PropertyName
            End Get
            Set(ByVal Value As String)
                _PropertyName = Value
            End Set
        End Property 'PropertyName

        Public Property PropertyFlags() As Integer
            Get
                Return _PropertyFlags
            End Get
            Set(ByVal Value As Integer)
                _PropertyFlags = Value
            End Set
        End Property 'PropertyFlags


        '''<summary>
        ''' Returns a PropertyValue as an XML custom tag string with attributes for Verbosity and Flags
        ''' </summary>
        ''' 
        Public ReadOnly Property XML(Optional ByVal Verbose As Boolean = True) As String
            Get
                Dim NameTag, ValueTag As String
                If _PropertyFlags <> 0 Then
                    NameTag = String.Format("<{1} flags={0}{2}{0}>", vbQuote, _PropertyName, _PropertyFlags)
                Else
                    NameTag = String.Format("<{0}>", _PropertyName)
                End If
                ValueTag = cHtmlEncoder.EncodeValue(_PropertyValue)
                If Verbose Then
                    Return String.Format("{0}{1}</{2}>", NameTag, ValueTag, _PropertyName)
                Else
                    Return String.Format("{0}{1}</>", NameTag, ValueTag)
                End If
            End Get
        End Property 'XML

    End Class 'cConfigProperty

    Private _Properties As SortedDictionary(Of String, cConfigProperty)
    Private _Dirty As Boolean = False
    Private _AppName As String
    Private _ConfigFilename As String
    ''' <summary>
    ''' Loads a single property, decrypting its name and/or value as its flags require
    ''' </summary>
    Private Sub LoadConfigProperty(ByVal PropertyName As String, ByVal PropertyValue As String, Optional ByVal PropertyFlags As Integer = 0)
        If (PropertyFlags And PropertyEncryptedName) Then PropertyName = _Crypto.Decrypt(PropertyName)
        If (PropertyFlags And PropertyEncryptedValue) Then
            SetConfigProperty(PropertyName, _Crypto.Decrypt(PropertyValue), PropertyFlags)
        Else
            SetConfigProperty(PropertyName, PropertyValue, PropertyFlags)
        End If
    End Sub 'LoadConfigProperty

    Function GetConfigProperty(ByVal PropertyName As String) As String
        If _Properties Is Nothing Then Return String.Empty
        'Next line will throw a keynotfound error if not found, so we screen for this
        If Not _Properties.ContainsKey(PropertyName) Then Return String.Empty
        Return _Properties(PropertyName).PropertyValue
    End Function 'GetConfigProperty

    ''' <summary>
    ''' Change the configuration property named in PropertyName to the PropertyValue provided.
    ''' Optionally 
    '''   * Updates the configuration file with default DoSave = True, 
    '''   Thus writing the change immediately to the ondisk file
    ''' </summary>
    ''' 
    ''' 
    Public Sub SetConfigProperty(ByVal PropertyName As String, ByVal PropertyValue As String, Optional ByVal PropertyFlags As Integer = 0, Optional ByVal DoSave As Boolean = True)
        Dim prop As cConfigProperty
        If _Properties Is Nothing Then _Properties = New SortedDictionary(Of String, cConfigProperty)
        If _Properties.ContainsKey(PropertyName) Then
            prop = _Properties(PropertyName)
            If PropertyValue <> prop.PropertyValue OrElse (PropertyFlags <> 0 AndAlso PropertyFlags <> prop.PropertyFlags) Then
                prop.PropertyValue = PropertyValue
                If PropertyFlags <> 0 Then prop.PropertyFlags = PropertyFlags
                If Not _Dirty Then
                    _Dirty = True
                    RaiseEvent DirtyChanged(Me, New ConfigEventArgs(PropertyName, PropertyValue, PropertyFlags, DoSave, Dirty))
                End If
            End If
        Else
            _Properties.Add(PropertyName, New cConfigProperty(PropertyName, PropertyValue, PropertyFlags))
            If Not _Dirty Then
                _Dirty = True
                RaiseEvent DirtyChanged(Me, New ConfigEventArgs(PropertyName, PropertyValue, PropertyFlags, DoSave, Dirty))
            End If
        End If
        If DoSave Then SaveConfig()
        RaiseEvent PropertyChanged(Me, New ConfigEventArgs(PropertyName, PropertyValue, PropertyFlags, DoSave, Dirty))
    End Sub 'SetConfigProperty

    ''' <summary>
    ''' Returns the configuration property Value named in PropertyName or String.Empty if none
    ''' </summary>
    Default Public Property Value(ByVal PropertyName As String) As String
        Get
            Return GetConfigProperty(PropertyName)
        End Get
        Set(ByVal Value As String)
            SetConfigProperty(PropertyName, Value)
        End Set
    End Property 'Value

    Public ReadOnly Property toString(ByVal PropertyName As String, Optional ByVal ValueIfMissingNullorNotInteger As String = "") As String
        Get
            Dim S As String = GetConfigProperty(PropertyName)
            If S = "" Then
                Return ValueIfMissingNullorNotInteger
            Else
                Return S
            End If
        End Get
    End Property 'toString

    ''' <summary>
    ''' Returns the configuration property value named within PropertyName as a Double.
    ''' If PropertyValue is not found or Nothing or ""
    ''' OR PropertyValue could not be converted to Double, returns the default ValueIfMissing argument.
    ''' Default value for ValueIfMissing argument is (0)
    ''' </summary>
    Public ReadOnly Property toDouble(ByVal PropertyName As String, Optional ByVal ValueIfMissingNullorNotInteger As Double = 0) As Double
        Get
            Dim D As Double
            If Double.TryParse(GetConfigProperty(PropertyName), D) Then
                Return D
            Else
                Return ValueIfMissingNullorNotInteger
            End If
        End Get
    End Property 'toDouble

    ''' <summary>
    ''' Returns the configuration property value named within PropertyName as an Integer.
    ''' If PropertyValue is not found or Nothing or "" 
    ''' OR PropertyValue could Not be converted to Integer, returns the default ValueIfMissing argument.
    ''' Default value for ValueIfMissing argument is (0)
    ''' </summary>
    Public ReadOnly Property toInteger(ByVal PropertyName As String, Optional ByVal ValueIfMissingNullorNotInteger As Integer = 0) As Integer
        Get
            Dim I As Integer
            If Integer.TryParse(GetConfigProperty(PropertyName), I) Then
                Return I
            Else
                Return ValueIfMissingNullorNotInteger
            End If
        End Get
    End Property 'toInteger

    ''' <summary>
    ''' Returns the configuration property value named within PropertyName as a boolean.
    ''' If PropertyValue is not found or Nothing or "" 
    ''' OR PropertyValue could Not be converted to boolean, returns the default ValueIfMissing argument.
    ''' Default value for ValueIfMissing argument is (False)
    ''' </summary>
    Public ReadOnly Property toBoolean(ByVal PropertyName As String, Optional ByVal ValueIfMissingNullorNotInteger As Boolean = False) As Boolean
        Get
            Dim I As Boolean
            If Boolean.TryParse(GetConfigProperty(PropertyName), I) Then
                Return I
            Else
                Return ValueIfMissingNullorNotInteger
            End If
        End Get
    End Property 'toboolean

    ''' <summary>
    ''' Returns the configuration property value named within PropertyName as a Short integer
    ''' If PropertyValue is not found or Nothing or "" 
    ''' OR PropertyValue could Not be converted to Short, returns the default ValueIfMissing argument.
    ''' Default value for ValueIfMissing argument is (0)
    ''' </summary>
    Public ReadOnly Property toInt16(ByVal PropertyName As String, Optional ByVal ValueIfMissingNullorNotInteger As Int16 = 0) As Int16
        Get
            Dim I As Int16
            If Int16.TryParse(GetConfigProperty(PropertyName), I) Then
                Return I
            Else
                Return ValueIfMissingNullorNotInteger
            End If
        End Get
    End Property 'toInt16

    ''' <summary>
    ''' Returns the String value stored with <br/>
    '''    PropertyName <i>"Name"</i> <br/>
    '''    PropertyValue <i>"Value"</i> <br/>
    ''' in the XML Configuration (.config) file, or String.Empty if none.<br/> 
    ''' Updates SortedDictionary Properties &amp; raises PropertyChanged Event for each name-value pair in the file.<br/> 
    ''' </summary>
    Public Function LoadConfig() As String
        Dim CFG As DataSet = GetConfigDataset()
        Try
            CFG.ReadXml(_ConfigFilename)
        Catch FNF As System.IO.FileNotFoundException
            Return "?FNF"
        Catch ex As Exception
            Throw New Exception("DORVAFEN.cConfig.LoadConfig Exception", ex)
        End Try
        Dim MetadataLevel As Integer
        Try
            If Not Integer.TryParse(CFG.Tables("Configuration").Rows(0).Item(0), MetadataLevel) Then
                Return "?INVCONFIG, MetadataLevel not numeric"
            End If
        Catch CFGEX As Exception
            Throw New Exception("DORVAFEN.cConfig.LoadConfig Exception when reading Metadata Level", CFGEX)
        End Try
        ' Load the Properties
        _Properties = Nothing ' Ensure We have a clean (empty) dictionary.
        Dim PropertyName, PropertyValue As String, Flags As Integer
        For Each DR As DataRow In CFG.Tables("Properties").Rows
            Flags = Integer.Parse(DR("PropertyFlags"))
            PropertyValue = DR("PropertyValue")
            PropertyName = DR("PropertyName")
            'Encrypted Value?
            If (Flags And PropertyEncryptedValue) Then PropertyValue = CryptoObj.Decrypt(PropertyValue)
            'Encrypted Name?
            If (Flags And PropertyEncryptedName) Then PropertyName = CryptoObj.Decrypt(PropertyName)
            'Load the Decrypted Value
            SetConfigProperty(PropertyName, PropertyValue, Flags, False)

        Next DR
        If _Dirty Then
            _Dirty = False
            RaiseEvent DirtyChanged(Me, New ConfigEventArgs("", "", 0, False, Dirty))
        End If
        Return "OK"
    End Function 'LoadConfig

    Private _Crypto As cCrypto
    ''' <summary>
    ''' Provides an optional cCrypto object if the config file is to be encrypted, 
    ''' otherwise in the clear.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property CryptoObj() As cCrypto
        Get
            If _Crypto Is Nothing Then _Crypto = cCrypto.CreateCrypto
            Return _Crypto
        End Get
        Set(ByVal Value As cCrypto)
            _Crypto = Value
        End Set
    End Property 'CryptoObj
    ''' <summary>
    ''' Writes the Configuration file to the DISK.
    ''' Encrypts the properties If FLAG is Marked.
    ''' </summary>
    Public Sub SaveConfig()
        Dim CFG As DataSet = GetConfigDataset()

        Dim DT As DataTable = CFG.Tables("Configuration")
        Dim DR As DataRow = DT.NewRow
        DR("MetadataLevel") = 0
        DR("DateCreated") = Now
        DR("Author") = "Alex Example (alex@mail.example)"
        DR("Description") = _AppName
        DT.Rows.Add(DR)
        ' Load the Properties
        If Properties IsNot Nothing Then
            DT = CFG.Tables("Properties")
            For Each KVP As KeyValuePair(Of String, cConfigProperty) In Properties
                DR = DT.NewRow
                DR("PropertyFlags") = KVP.Value.PropertyFlags
                DR("PropertyName") = KVP.Value.PropertyName
                DR("PropertyValue") = KVP.Value.PropertyValue

                'Encrypted Name?
                If (KVP.Value.PropertyFlags And PropertyEncryptedName) Then
                    DR("PropertyName") = CryptoObj.Encrypt(KVP.Value.PropertyName)
                End If
                'Encrypted Value?
                If (KVP.Value.PropertyFlags And PropertyEncryptedValue) Then
                    DR("PropertyValue") = CryptoObj.Encrypt(KVP.Value.PropertyValue)
                End If
                'Write to the DATASET.
                DT.Rows.Add(DR)
            Next KVP
        End If

        Try
            CFG.WriteXml(_ConfigFilename)

        Catch ex As Exception
            Throw New Exception(String.Format("DORVAFEN.cConfig.SaveConfig-Unable to write to {0}", _ConfigFilename), ex)
        End Try
        If _Dirty Then
            _Dirty = False
            RaiseEvent DirtyChanged(Me, New ConfigEventArgs("", "", 0, False, Dirty))
        End If
    End Sub 'SaveConfig

    ''' <summary>
    ''' We Implement a default format of StringStringStringInteger MetadataLevel 0 to hold the Config File
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>

    Private Function GetConfigDataset() As DataSet
        Dim DS As DataSet = New DataSet("Config")
        Dim DT As DataTable

        DT = New DataTable("Configuration")
        DT.Columns.Add("MetadataLevel", GetType(Integer))
        DT.Columns.Add("DateCreated", GetType(DateTime))
        DT.Columns.Add("Author", GetType(String))
        DT.Columns.Add("Description", GetType(String))
        DS.Tables.Add(DT)

        DT = New DataTable("Properties")
        DT.Columns.Add("PropertyName", GetType(String))
        DT.Columns.Add("PropertyValue", GetType(String))
        DT.Columns.Add("PropertyFlags", GetType(Integer))
        DS.Tables.Add(DT)
        Return DS
    End Function

    Private Const PropertyEncryptedValue As Integer = &H400
    Private Const PropertyEncryptedName As Integer = &H800


#Region "Events"
    Public Class ConfigEventArgs
        Inherits EventArgs
        Public PropertyName As String
        Public PropertyValue As String
        Public PropartyFlags As Integer
        Public Saved As Boolean
        Public Dirty As Boolean
        Public Sub New(ByVal PropertyName As String, ByVal PropertyValue As String, ByVal PropertyFlags As Integer, ByVal Saved As Boolean, ByVal dirty As Boolean)
            Me.PropertyName = PropertyName
            Me.PropertyValue = PropertyValue
            Me.PropartyFlags = PropertyFlags
            Me.Saved = Saved
            Me.Dirty = dirty
        End Sub 'New
    End Class 'ConfigEventArgs

    Public Event PropertyChanged(ByVal Sender As Object, ByVal e As ConfigEventArgs)
    Public Event DirtyChanged(ByVal Sender As Object, ByVal e As ConfigEventArgs)

    Public Sub New(ApplicationName As String, Optional ConfigFilename As String = Nothing, Optional ByVal Load As Boolean = False, Optional ConfigDirectory As String = Nothing)

        MyBase.New()
        If ConfigFilename Is Nothing Then
            If ConfigDirectory Is Nothing Then
                _ConfigFilename = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\" & My.Application.Info.AssemblyName & ".config"
            Else
                _ConfigFilename = ConfigDirectory & "\" & My.Application.Info.AssemblyName & ".config"
            End If
        Else
            _ConfigFilename = ConfigFilename
        End If
        _AppName = ApplicationName
        If Load Then
            If LoadConfig() <> "OK" Then SaveConfig()

        End If

    End Sub 'New

    Public ReadOnly Property Properties() As SortedDictionary(Of String, cConfigProperty)
        Get
            If _Properties Is Nothing Then _Properties = New SortedDictionary(Of String, cConfigProperty)
            Return _Properties
        End Get
    End Property 'Properties 
    Public ReadOnly Property ConfigFilename() As String
        Get
            Return _ConfigFilename
        End Get
    End Property 'ConfigFilename

    Public ReadOnly Property Dirty() As Boolean
        Get
            Return _Dirty
        End Get
    End Property 'Dirty
#End Region 'Events

End Class 'class
