''' <summary>
''' Facts about this program: taken from this assembly, so a host that loads it sees the same.
''' </summary>
Public Class clsThisApp

    Private ReadOnly oAssembly As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()

    ''' <summary>
    ''' Folder of AdvancedSQLSVC.exe, without trailing separator.
    ''' </summary>
    Public ReadOnly Property AppPath As String
        Get
            Return IO.Path.GetDirectoryName(oAssembly.Location)
        End Get
    End Property

    Public ReadOnly Property ExeName As String
        Get
            Return IO.Path.GetFileName(oAssembly.Location)
        End Get
    End Property

    Public ReadOnly Property ExeVersion As String
        Get
            Return oAssembly.GetName().Version.ToString
        End Get
    End Property

    Public ReadOnly Property LocalPCName As String
        Get
            Return Environment.MachineName
        End Get
    End Property

End Class
