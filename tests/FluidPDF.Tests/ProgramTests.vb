''' <summary>
''' The jobs of the program, each driven through Main as a user drives it.
''' </summary>
Public Class ProgramTests

    <Fact>
    Public Sub StartShowsRegistrationAndTrialThenAWhitePage()
        Ui.Run(Sub()
                   Using answers As New Answers
                       Dim m As Main = StartMain(answers)
                       Assert.Contains("Registration|The registration key is not valid. You can register at www.pdf-registration.example", answers.Seen(0))
                       Assert.EndsWith("|You have 10 documents left in demonstration mode.", answers.Seen(1))
                       Assert.StartsWith("Add Page|", answers.Seen(2))
                       Dim canvas As Bitmap = m.PageCanvas.Image
                       Assert.Equal(Color.White.ToArgb(), canvas.GetPixel(canvas.Width \ 2, canvas.Height \ 2).ToArgb())
                       Assert.Equal(Color.White.ToArgb(), canvas.GetPixel(0, 0).ToArgb())
                       Dim saved As New Options
                       saved.Load()
                       Assert.Equal(1S, saved.trialDocs)
                       m.Close()
                   End Using
               End Sub)
    End Sub
End Class
