Namespace ViewModel
    ''' <summary>
    ''' One installed host version found in the registry: the full path of its PCDLRN.exe and the
    ''' version number taken from its class name, for example "14.0".
    ''' </summary>
    Public Class clsPCDVersion
        Public Property VersionFullPath As String
        Public Property VersionNumber As String
    End Class
End Namespace
