Imports Xunit

' The service keeps its state in modules, so the tests run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module TestFiles

    ''' <summary>
    ''' Reads the paths as the service does, then writes its ini file from the given lines.
    ''' </summary>
    Friend Sub WriteIni(ByVal ParamArray aLines() As String)
        Assert.Equal(0, fkt_MainRead())
        IO.File.WriteAllLines(gl_sIniFile, aLines)
        gl_iErrorCounter = 0
    End Sub

    Friend Function NewFolder() As String
        Dim sFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(sFolder)
        Return sFolder & "/"
    End Function

    Friend Sub WaitFor(ByVal fCondition As Func(Of Boolean), ByVal iSeconds As Integer)
        Dim dEnd As Date = Now.AddSeconds(iSeconds)
        Do Until fCondition() OrElse Now > dEnd
            Threading.Thread.Sleep(100)
        Loop
        Assert.True(fCondition(), "condition not reached in " & iSeconds & " s")
    End Sub

End Module
