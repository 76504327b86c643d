''' <summary>
''' Runs the program's entry point with console output captured and empty input, then checks that
''' driver identity, initialization, error query and close messages were printed and no exception
''' message was.
''' </summary>
Public Class ProgramTests

    <Fact>
    Public Sub RunsInSimulationThroughTheDriver()
        Dim output As New StringWriter()
        Console.SetOut(output)
        ' An empty reader makes any console line read return end of input at once instead of
        ' waiting.
        Console.SetIn(New StringReader(""))

        Reflection.Assembly.Load("N67xxReadFileExample").EntryPoint.Invoke(Nothing, Nothing)

        Dim printed As String = output.ToString()
        Assert.Contains("Identifier: ", printed)
        Assert.Contains("Revision: ", printed)
        Assert.Contains("Description: ", printed)
        Assert.Contains("Initializing... Done.", printed)
        ' ErrorQuery always sets code 0 and "No error", so this holds whenever the program reaches
        ' that call.
        Assert.Contains("ErrorQuery: 0, No error", printed)
        Assert.Contains("Closing initialized driver...", printed)
        Assert.DoesNotContain("Exception Error:", printed)
    End Sub

End Class
