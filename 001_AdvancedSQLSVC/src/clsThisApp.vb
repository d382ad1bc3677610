''' <summary>
''' Facts about this program: taken from this assembly, so a host that loads it sees the same.
''' </summary>
Public Class clsThisApp

    Private ReadOnly sLocation As String = Reflection.Assembly.GetExecutingAssembly().Location

    ''' <summary>
    ''' Folder of AdvancedSQLSVC.exe, without trailing separator.
    ''' </summary>
    Public ReadOnly Property AppPath As String
        Get
            Return IO.Path.GetDirectoryName(sLocation)
        End Get
    End Property

    Public ReadOnly Property ExeName As String
        Get
            Return IO.Path.GetFileName(sLocation)
        End Get
    End Property

    Public ReadOnly Property ExeVersion As String
        Get
            Return Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString
        End Get
    End Property

    Public ReadOnly Property LocalPCName As String
        Get
            Return Environment.MachineName
        End Get
    End Property

End Class
