' Stand-in for the parts of the OpenNETCF Smart Device Framework that the program calls
' (OpenNETCF.Win32.Registry and RegistryKey, OpenNETCF.Windows.Forms.Clipboard). The real
' library is not served here; these hand on to the desktop framework's registry and clipboard.

Namespace OpenNETCF.Win32

    Public NotInheritable Class Registry
        Public Shared ReadOnly CurrentUser As New RegistryKey(Microsoft.Win32.Registry.CurrentUser)

        Private Sub New()
        End Sub
    End Class

    Public NotInheritable Class RegistryKey
        Private ReadOnly key As Microsoft.Win32.RegistryKey

        Friend Sub New(ByVal key As Microsoft.Win32.RegistryKey)
            Me.key = key
        End Sub

        Private Shared Function Wrap(ByVal key As Microsoft.Win32.RegistryKey) As RegistryKey
            If key Is Nothing Then Return Nothing
            Return New RegistryKey(key)
        End Function

        Public Function OpenSubKey(ByVal name As String, ByVal writable As Boolean) As RegistryKey
            Return Wrap(key.OpenSubKey(name, writable))
        End Function

        Public Function CreateSubKey(ByVal subkey As String) As RegistryKey
            Return Wrap(key.CreateSubKey(subkey))
        End Function

        Public Function GetValue(ByVal name As String) As Object
            Return key.GetValue(name)
        End Function

        Public Sub SetValue(ByVal name As String, ByVal value As Object)
            key.SetValue(name, value)
        End Sub

        Public Sub DeleteValue(ByVal name As String)
            key.DeleteValue(name)
        End Sub

        Public Sub Close()
            key.Close()
        End Sub
    End Class

End Namespace

Namespace OpenNETCF.Windows.Forms

    Public NotInheritable Class Clipboard
        Private Sub New()
        End Sub

        Public Shared Sub SetClipboardText(ByVal text As String)
            ' The desktop clipboard refuses empty text; an empty copy empties it instead.
            If String.IsNullOrEmpty(text) Then
                System.Windows.Forms.Clipboard.Clear()
            Else
                System.Windows.Forms.Clipboard.SetText(text)
            End If
        End Sub

        Public Shared Function GetClipboardText() As String
            Return System.Windows.Forms.Clipboard.GetText()
        End Function
    End Class

End Namespace
