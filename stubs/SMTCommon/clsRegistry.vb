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

    Private Function ReadValue() As Object
        Using lobjKey As RegistryKey = OpenSection(False)
            Return If(lobjKey Is Nothing, Nothing, lobjKey.GetValue(ValueKey))
        End Using
    End Function

    Private Sub WriteValue(ByVal objValue As Object, ByVal enuKind As RegistryValueKind)
        Using lobjKey As RegistryKey = OpenSection(True)
            lobjKey.SetValue(ValueKey, objValue, enuKind)
        End Using
    End Sub

    Public ReadOnly Property KeyExists As Boolean
        Get
            Using lobjKey As RegistryKey = OpenSection(False)
                Return lobjKey IsNot Nothing
            End Using
        End Get
    End Property

    Public ReadOnly Property ValueExists As Boolean
        Get
            Return ReadValue() IsNot Nothing
        End Get
    End Property

    Public Sub CreateSectionKey()
        OpenSection(True).Dispose()
    End Sub

    ''' <summary>The value as text; "" when it is missing.</summary>
    Public Property KeyStringValue As String
        Get
            Return CStr(If(ReadValue(), ""))
        End Get
        Set(ByVal value As String)
            WriteValue(value, RegistryValueKind.String)
        End Set
    End Property

    ''' <summary>The value as a number; 0 when it is missing or not a number.</summary>
    Public Property KeyIntegerValue As Integer
        Get
            Dim lobjValue As Object = ReadValue()
            Return If(IsNumeric(lobjValue), CInt(lobjValue), 0)
        End Get
        Set(ByVal value As Integer)
            WriteValue(value, RegistryValueKind.DWord)
        End Set
    End Property
End Class
