''' <summary>
''' A Windows form that turns the SolidWorks document active at the time into DXF drawings with six
''' standard views spaced by a distance typed in millimetres. Both procedures check the spacing
''' text, the active document and the drawing template, then build a drawing from the template,
''' place the views, save it as DXF next to the model and write to the log box. main repeats this
''' for every configuration of the model and closes each drawing. test does it once, for the active
''' configuration only, and leaves the drawing open for inspection. The spacing text is stored in
''' My.Settings after a run that gets past the checks and is restored when the form loads.
''' </summary>
Public Class main_form

    Sub main()

        Dim boolstatus As Boolean
        Dim ConfigName As String = Nothing
        Dim CurrFilePath As String = Nothing
        Dim dir As String = Nothing
        Dim boolSaveStat As Boolean

        Dim ConfigNameArray As Object
        Dim strConfigNameValue As String = Nothing

        ' The text is in millimetres and the API places views in metres, so 50 mm becomes 0.05.
        ' Empty or non-numeric text is refused with a message before SolidWorks is touched.
        If Not IsNumeric(TextBox_rozestup.Text) Then
            MsgBox("Rozteč musí být číslo v milimetrech." & vbCr & " - nelze pokračovat.")
            Exit Sub
        End If
        Dim rozestup As Double = TextBox_rozestup.Text / 1000

        Dim swApp As SldWorks.SldWorks
        Dim swModel As SldWorks.ModelDoc2
        Dim swConfig As SldWorks.Configuration
        Dim swDraw As SldWorks.DrawingDoc
        Dim boolSheetstat As Boolean
        Dim swView As SldWorks.View

        Dim sNewTemplate As String


        'Start SolidWorks
        swApp = CreateObject("SldWorks.Application")

        swModel = swApp.ActiveDoc
        If swModel Is Nothing Then
            MsgBox("Lze použít pouze v aktivním okně otevřeného dílu/sestavy." & vbCr & " - nelze pokračovat.")
            Exit Sub
        End If

        ' The string preference with index 10 is used as the drawing template path, and it must
        ' name an existing file or the run stops.
        sNewTemplate = swApp.GetUserPreferenceStringValue(10)

        If Not IO.File.Exists(sNewTemplate) Then
            MsgBox("Nebyla nalezena šablona výkresu" & vbCr & " - nelze pokračovat.")
            Exit Sub
        End If

        ' Accepts the document type codes 0, 1 and 2; test accepts only 1 and 2.
        If swModel.GetType = 2 Or swModel.GetType = 1 Or swModel.GetType = 0 Then
            ' The trailing backslash lets the configuration name and ".dxf" be appended straight
            ' onto the directory.
            dir = IO.Path.GetDirectoryName(swModel.GetPathName) & "\"
            CurrFilePath = swModel.GetPathName
            TextBox_log.Text = Nothing
        Else
            MsgBox("Lze použít pouze v aktivním okně otevřeného dílu/sestavy." & vbCr & " - nelze pokračovat.")
            Exit Sub
        End If

        ' Get the active configuration
        swConfig = swModel.GetActiveConfiguration
        ' And the name of that configuration

        ConfigName = swConfig.Name

        ' The name list is read once, before any configuration is switched.
        ConfigNameArray = swModel.GetConfigurationNames()

        For lng = 0 To UBound(ConfigNameArray)

            strConfigNameValue = ConfigNameArray(lng)
            swConfig = swModel.GetConfigurationByName(strConfigNameValue)

            boolstatus = swModel.ShowConfiguration2(strConfigNameValue)

            swConfig = swModel.GetActiveConfiguration
            ConfigName = swConfig.Name
            ' Assigning instead of appending means the log shows only the current configuration
            ' and the export lines that follow it.
            TextBox_log.Text = "Aktivni konfigurace : " & ConfigName

            ' The new drawing becomes the active document, so swModel is taken again from
            ' ActiveDoc and used as the DrawingDoc.
            swModel = swApp.NewDocument(sNewTemplate, 0, 0.297, 0.42)

            swModel = swApp.ActiveDoc
            swDraw = swModel

            'Create view on new sheet

            swView = swDraw.CreateDrawViewFromModelView3(CurrFilePath, "*Front", 0, 0, 0)
            ' With the default 50 mm, rozestup is 0.05, so Front sits at x 0, Back at x 0.1, Left
            ' at x -0.05, Right at x 0.05, Bottom at y 0.05 and Top at y -0.05.
            swView = swDraw.CreateDrawViewFromModelView3(CurrFilePath, "*Back", rozestup * 2, 0, 0)
            swView = swDraw.CreateDrawViewFromModelView3(CurrFilePath, "*Left", rozestup * -1, 0, 0)
            swView = swDraw.CreateDrawViewFromModelView3(CurrFilePath, "*Right", rozestup, 0, 0)
            swView = swDraw.CreateDrawViewFromModelView3(CurrFilePath, "*Bottom", 0, rozestup, 0)
            swView = swDraw.CreateDrawViewFromModelView3(CurrFilePath, "*Top", 0, rozestup * -1, 0)

            ' The sheet is set to 0.42 by 0.297 after the views are placed, then the window zooms
            ' to fit before saving.
            boolSheetstat = swDraw.SetupSheet5("List1", 12, 13, 1, 1, True, "*.drt", 0.42, 0.297, "Default", True)
            swModel.ViewZoomtofit2()

            ' Each file is named after its configuration, so every configuration writes its own
            ' DXF into the model's folder.
            boolSaveStat = swModel.SaveAs3(dir & ConfigName & ".dxf", 0, 0)
            TextBox_log.Text = TextBox_log.Text & vbNewLine & If(boolSaveStat, "export : ", "chyba exportu : ") & dir & ConfigName & ".dxf"
            ' Refresh repaints the log while the loop still holds the UI thread, so progress shows
            ' between exports.
            TextBox_log.Refresh()
            swApp.CloseDoc("")
            ' The next pass calls the configuration methods on swModel, so after the drawing
            ' closes it must again be the model, taken here as whatever document is active.
            swModel = swApp.ActiveDoc

        Next lng

        swModel = Nothing
        swApp = Nothing

        TextBox_log.Text = TextBox_log.Text & vbNewLine & "Export dokončen."

        ' Only runs that pass every check reach this point, so the spacing is saved only when it
        ' was actually used.
        My.Settings.roztec = TextBox_rozestup.Text
        My.Settings.Save()

    End Sub

    Sub test()

        Dim ConfigName As String = Nothing
        Dim CurrFilePath As String = Nothing
        Dim dir As String = Nothing
        Dim boolSaveStat As Boolean

        If Not IsNumeric(TextBox_rozestup.Text) Then
            MsgBox("Rozteč musí být číslo v milimetrech." & vbCr & " - nelze pokračovat.")
            Exit Sub
        End If
        Dim rozestup As Double = TextBox_rozestup.Text / 1000

        Dim swApp As SldWorks.SldWorks
        Dim swModel As SldWorks.ModelDoc2
        Dim swConfig As SldWorks.Configuration
        Dim swDraw As SldWorks.DrawingDoc
        Dim boolSheetstat As Boolean
        Dim swView As SldWorks.View

        Dim sNewTemplate As String


        'Start SolidWorks
        swApp = CreateObject("SldWorks.Application")

        swModel = swApp.ActiveDoc
        If swModel Is Nothing Then
            MsgBox("Lze použít pouze v aktivním okně otevřeného dílu/sestavy." & vbCr & " - nelze pokračovat.")
            Exit Sub
        End If

        sNewTemplate = swApp.GetUserPreferenceStringValue(10)

        If Not IO.File.Exists(sNewTemplate) Then
            MsgBox("Nebyla nalezena šablona výkresu" & vbCr & " - nelze pokračovat.")
            Exit Sub
        End If

        If swModel.GetType = 2 Or swModel.GetType = 1 Then
            dir = IO.Path.GetDirectoryName(swModel.GetPathName) & "\"
            CurrFilePath = swModel.GetPathName
            TextBox_log.Text = Nothing
        Else
            MsgBox("Lze použít pouze v aktivním okně otevřeného dílu/sestavy." & vbCr & " - nelze pokračovat.")
            Exit Sub
        End If

        ' Get the active configuration
        swConfig = swModel.GetActiveConfiguration
        ' And the name of that configuration

        ConfigName = swConfig.Name
        ' Only the configuration already active is exported; nothing is switched.
        TextBox_log.Text = "Aktivni konfigurace : " & ConfigName

        swModel = swApp.NewDocument(sNewTemplate, 0, 0.297, 0.42)

        swModel = swApp.ActiveDoc
        swDraw = swModel

        'Create view on new sheet

        swView = swDraw.CreateDrawViewFromModelView3(CurrFilePath, "*Front", 0, 0, 0)
        swView = swDraw.CreateDrawViewFromModelView3(CurrFilePath, "*Back", rozestup * 2, 0, 0)
        swView = swDraw.CreateDrawViewFromModelView3(CurrFilePath, "*Left", rozestup * -1, 0, 0)
        swView = swDraw.CreateDrawViewFromModelView3(CurrFilePath, "*Right", rozestup, 0, 0)
        swView = swDraw.CreateDrawViewFromModelView3(CurrFilePath, "*Bottom", 0, rozestup, 0)
        swView = swDraw.CreateDrawViewFromModelView3(CurrFilePath, "*Top", 0, rozestup * -1, 0)

        boolSheetstat = swDraw.SetupSheet5("List1", 12, 13, 1, 1, True, "*.drt", 0.42, 0.297, "Default", True)
        swModel.ViewZoomtofit2()

        boolSaveStat = swModel.SaveAs3(dir & ConfigName & ".dxf", 0, 0)
        TextBox_log.Text = TextBox_log.Text & vbNewLine & If(boolSaveStat, "export : ", "chyba exportu : ") & dir & ConfigName & ".dxf"

        ' No CloseDoc is called here, so the test drawing stays open in SolidWorks.
        swModel = Nothing
        swApp = Nothing

        TextBox_log.Text = TextBox_log.Text & vbNewLine & "Test dokončen."

        MsgBox("Test dokončen." & vbCr & " Pokud rozteč vyhovuje a DXF soubor byl exportován v požadovaném tvaru a formátu," & vbCr & " zavřete testovací výkres a pokračujte kompletním exportem.")

        My.Settings.roztec = TextBox_rozestup.Text
        My.Settings.Save()

    End Sub

    Private Sub main_form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Restores the spacing from the last run that got past the checks, so both buttons start
        ' with it.
        TextBox_rozestup.Text = My.Settings.roztec

    End Sub

    Private Sub Button_test_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_test.Click

        test()

    End Sub

    Private Sub Button_main_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_main.Click

        main()

    End Sub

End Class
