' Wraps a Settings object persisted as XML. The constructor loads it from the given file, or
' writes the defaults there if the file is missing. Each property setter copies the new value into
' Settings, rewrites the whole file, then raises PropertyChanged for bindings. The selected index
' and selected version are mirrored in local fields, while CanEditComment reads straight from
' Settings.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.Serialization

Namespace ViewModel
    Public Class SettingsView
        Implements INotifyPropertyChanged

        Public Property FISettings As FileInfo

        ''' <summary>
        ''' Die Einstellungen werden mit der .XMLSerialize()-Methode nach jeder Änderung des Setting-Properties in der .XML gespeichert
        ''' </summary>
        <Browsable(False)>
        Protected _Settings As Settings
        Public ReadOnly Property Settings As Settings
            Get
                Return _Settings
            End Get
        End Property

        ''' <summary>
        ''' -1 means no selection, the same convention WPF selectors use for SelectedIndex.
        ''' </summary>
        Private _SelectedPCDVersionIndex As Integer = -1
        ''' <summary>
        ''' As soon it is written to the .XML it will be updated in SelectPCDVersionComboBox as well
        ''' </summary>
        Public Property SelectedPCDVersionIndex As Integer
            Get
                Return _SelectedPCDVersionIndex
            End Get
            Set(ByVal value As Integer)
                ' Every assignment rewrites the file, including the ones made in the constructor.
                ' The setters need FISettings and _Settings to be set already, which the
                ' constructor does before calling them.
                _SelectedPCDVersionIndex = value
                _Settings.SelectedPCDVersionIndex = value
                _Settings.XMLSerialize(FISettings.FullName)
                OnPropertyChanged("SelectedPCDVersionIndex")
            End Set
        End Property

        Protected _SelectedPCDVersion As String
        ''' <summary>
        ''' As soon it is loaded or is selected in SelectPCDVersionComboBox it will be saved to .xml
        ''' </summary>
        Public Property SelectedPCDVersion As String
            Get
                Return _SelectedPCDVersion
            End Get
            Set(ByVal value As String)
                _SelectedPCDVersion = value
                _Settings.SelectedPCDVersion = value
                _Settings.XMLSerialize(FISettings.FullName)
                OnPropertyChanged("SelectedPCDVersion")
            End Set
        End Property

        ''' <summary>
        ''' Has no backing field: the value lives only in _Settings.
        ''' </summary>
        Public Property CanEditComment As Boolean
            Get
                Return _Settings.CanEditComment
            End Get
            Set(value As Boolean)
                _Settings.CanEditComment = value
                _Settings.XMLSerialize(FISettings.FullName)
                OnPropertyChanged("CanEditComment")
            End Set
        End Property

        Public Sub New(_SettingsFile As String)
            Try
                ' Defaults are created first, so if deserialization throws, _Settings keeps the
                ' defaults and the error is shown.
                _Settings = New Settings 'Standardwerte

                FISettings = New FileInfo(_SettingsFile)
                If Not FISettings.Exists Then
                    'Verzeichnis anlegen falls noch nicht existent
                    If FISettings.Directory.Exists = False Then FISettings.Directory.Create()

                    _Settings.XMLSerialize(FISettings.FullName) 'Speichere erstmalig die Standardwerte
                Else
                    _Settings = Settings.XmlDeserialize(FISettings.FullName)
                End If

                ' Assigning through the setters rather than the fields pushes the loaded values
                ' back into Settings, saves them and notifies bindings. An empty or missing
                ' version name is skipped, which leaves _SelectedPCDVersion as Nothing.
                SelectedPCDVersionIndex = Settings.SelectedPCDVersionIndex
                If Not String.IsNullOrEmpty(Settings.SelectedPCDVersion) Then SelectedPCDVersion = Settings.SelectedPCDVersion

            Catch ex As Exception
                MessageBox.Show(ex.Message, "SettingsView - Sub New()", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub

#Region "Property Changed Event"
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
#End Region
    End Class
End Namespace
