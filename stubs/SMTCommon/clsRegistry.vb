' Stand-in for the maker's shared library SMTCommon (not to be had): registry access over
' Microsoft.Win32. Set ClassKey, SectionKey and ValueKey, then read or write the value.
Imports Microsoft.Win32

Public Class clsRegistry
    Public Property ClassKey As RegistryHive = RegistryHive.CurrentUser
    Public Property SectionKey As String = ""
    Public Property ValueKey As String = ""

    Private Function OpenSection(ByVal blnWritable As Boolean) As RegistryKey
        Dim lobjBase As RegistryKey = RegistryKey.OpenBaseKey(ClassKey, RegistryView.Default)
        If blnWritable Then Return lobjBase.CreateSubKey(SectionKey)
        Return lobjBase.OpenSubKey(SectionKey, False)
    End Function

    Public ReadOnly Property KeyExists As Boolean
        Get
            Using lobjKey As RegistryKey = OpenSection(False)
                Return lobjKey IsNot Nothing
            End Using
        End Get
    End Property

    Public ReadOnly Property ValueExists As Boolean
        Get
            Using lobjKey As RegistryKey = OpenSection(False)
                Return lobjKey IsNot Nothing AndAlso lobjKey.GetValue(ValueKey) IsNot Nothing
            End Using
        End Get
    End Property

    Public Sub CreateSectionKey()
        OpenSection(True).Dispose()
    End Sub

    ''' <summary>The value as text; "" when it is missing.</summary>
    Public Property KeyStringValue As String
        Get
            Using lobjKey As RegistryKey = OpenSection(False)
                If lobjKey Is Nothing Then Return ""
                Return CStr(lobjKey.GetValue(ValueKey, ""))
            End Using
        End Get
        Set(ByVal value As String)
            Using lobjKey As RegistryKey = OpenSection(True)
                lobjKey.SetValue(ValueKey, value, RegistryValueKind.String)
            End Using
        End Set
    End Property

    ''' <summary>The value as a number; 0 when it is missing or not a number.</summary>
    Public Property KeyIntegerValue As Integer
        Get
            Using lobjKey As RegistryKey = OpenSection(False)
                If lobjKey Is Nothing Then Return 0
                Dim lobjValue As Object = lobjKey.GetValue(ValueKey, 0)
                Return If(IsNumeric(lobjValue), CInt(lobjValue), 0)
            End Using
        End Get
        Set(ByVal value As Integer)
            Using lobjKey As RegistryKey = OpenSection(True)
                lobjKey.SetValue(ValueKey, value, RegistryValueKind.DWord)
            End Using
        End Set
    End Property
End Class
