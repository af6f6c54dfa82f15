' Runs the program's two jobs through frmMain, on a small game that each test writes itself.
Public Class SwapTests
    Implements IDisposable

    Private ReadOnly game As String = Path.Combine(Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName, "game")

    ' A record: its header word (type in the high 6 bits, payload length in the low 10), then its
    ' payload, every word low byte first.
    Private Shared Function Record(type As Integer, ParamArray words() As Integer) As IEnumerable(Of Byte)
        Return {type * 1024 + words.Length * 2}.Concat(words).SelectMany(Function(w) {CByte(w Mod 256), CByte(w \ 256)})
    End Function

    ' Two planet records (type 13) with a fleet (16) after the first, a waypoint (20) after the
    ' second, and a fleet at planet 5 that no swap of 8 and 22 touches.
    Private Shared Function Hst(first() As Integer, second() As Integer, fleet() As Integer, waypoint() As Integer) As Byte()
        Return Record(8, 1, 2).Concat(Record(13, first)).Concat(Record(16, {0, 0, 0}.Concat(fleet).ToArray())) _
            .Concat(Record(13, second)).Concat(Record(20, waypoint)).Concat(Record(16, 0, 0, 0, 5, 1, 2)).Concat(Record(0)).ToArray()
    End Function

    ' 84 header bytes, then 30 planets, planet i at (1005 + 10 * i, 200 + i), then 4 bytes.
    Private Sub WriteGame()
        Dim xy = New Byte(83) {}.Concat(Enumerable.Range(0, 30).SelectMany(
            Function(i) BitConverter.GetBytes(If(i = 0, 5, 10) + (200 + i) * 1024))).Concat(New Byte(3) {})
        File.WriteAllBytes(game & ".xy", xy.ToArray())
        File.WriteAllBytes(game & ".hst", Hst({&HC008, &HA1A2, &HA3A4}, {&H4016, &HB1B2, &HB3B4, &HB5B6}, {8, 1085, 208}, {1225, 222, 22}))
    End Sub

    ' Fills the form's boxes, clicks Swap and returns the text of the message box, which it closes.
    Private Shared Function Swap(name As String, oldID As String, newID As String) As String
        Dim message As String = Nothing
        Using form As New frmMain(), timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick,
                Sub()
                    Dim box = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f IsNot form)
                    If box Is Nothing Then Return
                    message = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)
                    box.Close()
                End Sub
            form.Show()
            form.Controls("txtHstFilename").Text = name
            form.Controls("txtOldPlanetID").Text = oldID
            form.Controls("txtNewPlanetID").Text = newID
            timer.Start()
            CType(form.Controls("butSwap"), Button).PerformClick()
        End Using
        Return message
    End Function

    <Fact>
    Public Sub StartOpensTheMainForm()
        Dim shown As Form = Nothing
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       shown = Application.OpenForms(0)
                                       shown.Close()
                                   End Sub
            timer.Start()
            GetType(frmMain).Assembly.EntryPoint.Invoke(Nothing, Nothing)
        End Using
        Assert.IsType(Of frmMain)(shown)
    End Sub

    ' Either order gives the same file: the planet records exchange contents and each position
    ' keeps its ID, and the fleet and waypoint go to the other planet at its coordinates.
    <Theory>
    <InlineData("8", "22")>
    <InlineData("22", "8")>
    Public Sub SwapExchangesThePlanets(oldID As String, newID As String)
        WriteGame()
        Assert.Equal("Complete", Swap(game & ".HST", oldID, newID))
        Assert.Equal(Hst({&H4008, &HB1B2, &HB3B4, &HB5B6}, {&HC016, &HA1A2, &HA3A4}, {22, 1225, 222}, {1085, 208, 8}),
                     File.ReadAllBytes(game & ".hst"))
    End Sub

    <Fact>
    Public Sub SwapWithoutXyLeavesTheHst()
        WriteGame()
        File.Delete(game & ".xy")
        Dim before = File.ReadAllBytes(game & ".hst")
        Assert.Equal("There has been an error reading the .xy file", Swap(game, "8", "22"))
        Assert.Equal(before, File.ReadAllBytes(game & ".hst"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Path.GetDirectoryName(game), True)
    End Sub
End Class
