''' <summary>
''' Drives main_form through its buttons against the SldWorks host, whose open documents are shared
''' by every instance in the process, and checks the DXF files written into a temporary folder and
''' the saved spacing setting. Each test calls Start, which empties the host's document list and
''' sets its environment variables before the form is built, then Click, then reads results with
''' Views. Dispose removes the folder.
''' </summary>
Public Class MainFormTests
    Implements IDisposable

    ''' <summary>
    ''' A new GUID per instance gives each test its own folder, so the DXF counts below see only
    ''' that test's files.
    ''' </summary>
    Private ReadOnly Dir As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Save and Reload go through this one object, so a value saved here outlives the test.
    ''' </summary>
    Private ReadOnly Settings As Export_views_to_DXF.My.MySettings = Export_views_to_DXF.My.MySettings.Default
    Private Messages As Integer

    ' Restarts the host with this model file (Nothing: no open document) and a drawing template
    ' that exists or not, then opens the window as the program does.
    Private Function Start(model As String, configurations As String, Optional template As String = "template.drwdot") As main_form
        ' Cleared first so the instance below opens nothing; the loop then closes whatever earlier
        ' tests left in the shared list.
        Environment.SetEnvironmentVariable("SLDWORKS_ACTIVEDOC", Nothing)
        Dim host As New SldWorks.SldWorks()
        Do While host.ActiveDoc IsNot Nothing
            host.CloseDoc("")
        Loop
        IO.Directory.CreateDirectory(Dir)
        IO.File.WriteAllText(IO.Path.Combine(Dir, "template.drwdot"), "")
        ' Points at the written template or, for "missing.drwdot", at a file that doesn't exist.
        Environment.SetEnvironmentVariable("SLDWORKS_DRAWING_TEMPLATE", IO.Path.Combine(Dir, template))
        If model IsNot Nothing Then
            ' Lines are split on vbLf; each non-blank trimmed line becomes a configuration, the
            ' first one active.
            IO.File.WriteAllText(IO.Path.Combine(Dir, model), configurations)
            Environment.SetEnvironmentVariable("SLDWORKS_ACTIVEDOC", IO.Path.Combine(Dir, model))
        End If
        Dim form As New main_form()
        form.Show()
        Return form
    End Function

    ' Clicks the button; each message box that it opens is counted and closed.
    Private Sub Click(button As Button)
        ' Ticks run on the UI thread while a modal box runs its own message loop, so the box is
        ' closed and PerformClick can return.
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       For Each box In Application.OpenForms.OfType(Of Form)().Where(Function(f) f.Modal).ToList()
                                           Messages += 1
                                           box.Close()
                                       Next
                                   End Sub
            timer.Start()
            button.PerformClick()
        End Using
    End Sub

    ' The TEXT entities of a DXF file, each as "x,y text".
    Private Function Views(name As String) As String()
        ' Even lines are group codes, odd lines values; x and y keep the last 10 and 20, so a
        ' TEXT's code 1 pairs with the position just before it: "10","40","20","0","1","*Right
        ' Long" gives "40,0 *Right Long".
        Dim lines = IO.File.ReadAllLines(IO.Path.Combine(Dir, name))
        Dim texts As New List(Of String), x = "", y = ""
        ' Stopping at Length-2 keeps lines(i + 1) in range.
        For i = 0 To lines.Length - 2 Step 2
            Select Case lines(i).Trim()
                Case "10" : x = lines(i + 1)
                Case "20" : y = lines(i + 1)
                Case "1" : texts.Add(x & "," & y & " " & lines(i + 1))
            End Select
        Next
        Return texts.ToArray()
    End Function

    ''' <summary>
    ''' Positions for a spacing of 40: Back at 2×40, sides and Bottom/Top at ±40; names end with the
    ''' configuration because the drawing appends the model's active one.
    ''' </summary>
    Private Shared Function Cross(configuration As String) As String()
        Return {"0,0 *Front", "80,0 *Back", "-40,0 *Left", "40,0 *Right", "0,40 *Bottom", "0,-40 *Top"}.Select(Function(view) view & " " & configuration).ToArray()
    End Function

    <Fact>
    Public Sub Start_ShowsSavedSpacingAndHint()
        Settings.roztec = "35"
        Using form As New main_form()
            form.Show()
            Assert.Equal("35", form.TextBox_rozestup.Text)
            Assert.Contains("Export DXF", form.TextBox_log.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ExportDxf_WritesOneDrawingPerConfigurationAndKeepsSpacing()
        ' Saving 50 first makes the later Reload prove that 40 was saved by the export.
        Settings.roztec = "50"
        Settings.Save()
        Dim form = Start("model.sldprt", "Default" & vbLf & "Long" & vbLf & "Short")
        form.TextBox_rozestup.Text = "40"
        Click(form.Button_main)

        For Each config In {"Default", "Long", "Short"}
            Assert.Equal(Cross(config), Views(config & ".dxf"))
        Next
        ' A new instance sees the same documents: every drawing was closed, leaving only the
        ' model.
        Dim host As New SldWorks.SldWorks()
        Assert.Equal(IO.Path.Combine(Dir, "model.sldprt"), host.ActiveDoc.GetPathName())
        host.CloseDoc("")
        Assert.Null(host.ActiveDoc)
        Assert.EndsWith("Export dokončen.", form.TextBox_log.Text)
        Assert.Equal(0, Messages)
        Settings.Reload() ' as at the next start
        ' Start closes the model and opens a new form, which shows the reloaded spacing.
        Assert.Equal("40", Start(Nothing, Nothing).TextBox_rozestup.Text)
    End Sub

    <Fact>
    Public Sub TestDxf_WritesActiveConfigurationAndLeavesDrawingOpen()
        Dim form = Start("model.sldasm", "Long" & vbLf & "Default")
        form.TextBox_rozestup.Text = "40"
        Click(form.Button_test)

        ' Only the active configuration, the first line "Long", is exported.
        Assert.Equal({IO.Path.Combine(Dir, "Long.dxf")}, IO.Directory.GetFiles(Dir, "*.dxf"))
        Assert.Equal(Cross("Long"), Views("Long.dxf"))
        ' 3 is a drawing: it stays active above the model.
        Assert.Equal(3, New SldWorks.SldWorks().ActiveDoc.GetType())
        Assert.Equal(1, Messages)
    End Sub

    ''' <summary>
    ''' No open document, a missing template, a drawing as the active document, an empty or
    ''' non-numeric spacing.
    ''' </summary>
    <Theory>
    <InlineData(Nothing, "template.drwdot", "33", False)>
    <InlineData(Nothing, "template.drwdot", "33", True)>
    <InlineData("model.sldprt", "missing.drwdot", "33", False)>
    <InlineData("model.sldprt", "missing.drwdot", "33", True)>
    <InlineData("drawing.slddrw", "template.drwdot", "33", False)>
    <InlineData("drawing.slddrw", "template.drwdot", "33", True)>
    <InlineData("model.sldprt", "template.drwdot", "", False)>
    <InlineData("model.sldprt", "template.drwdot", "abc", True)>
    Public Sub CheckedMistakes_ExportNothingAndKeepSavedSpacing(model As String, template As String, spacing As String, trial As Boolean)
        Settings.roztec = "50"
        Settings.Save()
        Dim form = Start(model, "Default", template)
        form.TextBox_rozestup.Text = spacing
        Click(If(trial, form.Button_test, form.Button_main))

        Assert.Empty(IO.Directory.GetFiles(Dir, "*.dxf"))
        Assert.Equal(1, Messages)
        Settings.Reload()
        ' The 50 saved above is unchanged.
        Assert.Equal("50", Settings.roztec)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If IO.Directory.Exists(Dir) Then IO.Directory.Delete(Dir, True)
    End Sub

End Class
