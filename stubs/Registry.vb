' Stand-in for the device registry of InTheHand.Win32: it hands on to the framework's own
' Microsoft.Win32 registry, which Mono keeps in files.
Namespace InTheHand.Win32

    Public Enum RegistryValueKind
        ''' <summary>
        ''' Only DWord exists here, unlike InTheHand.Win32, whose enumeration also offers String,
        ''' Binary and the other value kinds.
        ''' </summary>
        DWord = Microsoft.Win32.RegistryValueKind.DWord
    End Enum

    Public NotInheritable Class Registry
        Public Shared ReadOnly LocalMachine As New RegistryKey(Microsoft.Win32.Registry.LocalMachine)
        Public Shared ReadOnly CurrentUser As New RegistryKey(Microsoft.Win32.Registry.CurrentUser)
    End Class

    Public Class RegistryKey
        Private ReadOnly key As Microsoft.Win32.RegistryKey

        Friend Sub New(ByVal key As Microsoft.Win32.RegistryKey)
            Me.key = key
        End Sub

        ''' <summary>A key that does not exist opens as Nothing.</summary>
        Public Function OpenSubKey(ByVal name As String, ByVal writable As Boolean) As RegistryKey
            Dim found = key.OpenSubKey(name, writable)
            Return If(found Is Nothing, Nothing, New RegistryKey(found))
        End Function

        Public Function CreateSubKey(ByVal name As String) As RegistryKey
            Return New RegistryKey(key.CreateSubKey(name))
        End Function

        Public Sub SetValue(ByVal name As String, ByVal value As Object)
            key.SetValue(name, value)
        End Sub

        Public Sub SetValue(ByVal name As String, ByVal value As Object, ByVal kind As RegistryValueKind)
            key.SetValue(name, value, CType(kind, Microsoft.Win32.RegistryValueKind))
        End Sub

        Public Function GetValue(ByVal name As String) As Object
            Return key.GetValue(name)
        End Function

        Public Sub Close()
            key.Close()
        End Sub
    End Class

End Namespace
