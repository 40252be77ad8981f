''' <summary>
''' Holds one import or export item built by clsImportExport: its command string, display
''' description, file name, parameter type and value, and application type. Parameter type and value
''' start as "none", the same values clsImportExport assigns to items without a parameter. The other
''' fields start empty until set. Each property simply reads or writes its own backing field, with
''' no validation.
''' </summary>
Class clsImportExportEntry
#Region "Members"
    Dim mCmd As String = ""
    Dim mDesc As String = ""
    Dim mFilename As String = ""
    Dim mParamType As String = "none"
    Dim mParamValue As String = "none"
    Dim mCgiApp As String = ""
#End Region

#Region "Property"
    Public Property EntryCommand() As String
        Get
            Return mCmd
        End Get
        Set(ByVal Value As String)
            mCmd = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return mDesc
        End Get
        Set(ByVal Value As String)
            mDesc = Value
        End Set
    End Property

    Public Property FileName() As String
        Get
            Return mFilename
        End Get
        Set(ByVal Value As String)
            mFilename = Value
        End Set
    End Property

    Public Property ParamType() As String
        Get
            Return mParamType
        End Get
        Set(ByVal Value As String)
            mParamType = Value
        End Set
    End Property

    Public Property ParamValue() As String
        Get
            Return mParamValue
        End Get
        Set(ByVal Value As String)
            mParamValue = Value
        End Set
    End Property

    Public Property CGIApp() As String
        Get
            Return mCgiApp
        End Get
        Set(ByVal Value As String)
            mCgiApp = Value
        End Set
    End Property

#End Region

#Region "Constructor"
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

End Class
