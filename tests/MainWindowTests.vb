''' <summary>
''' Each test builds a fresh MainWindow through the field initializer and drives it through its
''' private state. It reads or replaces fields by reflection, calls private handlers directly, and
''' checks the status label, the log box and the collections behind the controls. Shown makes the
''' form visible, which the tests that click buttons or edit the grid call first. The dictionaries
''' returned by Field are the window's own objects, so changing them in place is seen by the
''' window's next call.
''' </summary>
Public Class MainWindowTests
    Private ReadOnly app As New MainWindow

    ''' <summary>
    ''' Looks up a non-public instance field by its exact name; a misspelled name makes GetField
    ''' return Nothing, so GetValue then throws NullReferenceException.
    ''' </summary>
    Private Function Field(ByVal name As String) As Object
        Return GetType(MainWindow).GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(app)
    End Function

    ''' <summary>
    ''' Invokes a non-public instance method with the arguments passed in order; two overloads
    ''' sharing the name make GetMethod throw AmbiguousMatchException.
    ''' </summary>
    Private Function CallPrivate(ByVal name As String, ParamArray args() As Object) As Object
        Return GetType(MainWindow).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(app, args)
    End Function

    ''' <summary>
    ''' PerformClick raises Click only on a control that can be selected, which requires the form to
    ''' be visible, so button-driven tests call this first.
    ''' </summary>
    Private Function Shown() As Form
        Dim window As Form = Field("mainForm")
        window.Show()
        Return window
    End Function

    Private Function Notice() As String
        Return CType(Field("statusLabel"), Label).Text
    End Function

    Private Function LogText() As String
        Return CType(Field("logDisplay"), RichTextBox).Text
    End Function

    <Fact>
    Public Sub StartOpensTheWindowWithInventoryThemesAndLog()
        Dim window = Shown()
        Assert.True(window.Visible)
        Assert.Equal("Floral Terrarium Workshop Manager", window.Text)
        Assert.Equal({"Glass Container: 50", "Succulents: 100", "Moss: 75", "Pebbles: 200", "Mini Figurines: 30"},
                     CType(Field("inventoryListBox"), ListBox).Items.Cast(Of String).ToArray)
        Assert.Equal(3, CType(Field("themeComboBox"), ComboBox).Items.Count)
        Assert.Contains("Workshop Initialized", LogText)
        Assert.Contains("Inventory Configured", LogText)
        Assert.Contains("Templates Loaded", LogText)
        window.Close()
    End Sub

    <Fact>
    Public Sub ChoosingAThemeListsTemplatesInStockAndAnotherThemeAfterATemplateWorks()
        Dim themes As ComboBox = Field("themeComboBox")
        Dim templates As ComboBox = Field("templateSelector")
        Dim inventory As Dictionary(Of String, Integer) = Field("inventory")
        ' With Pebbles and Moss removed, two templates stay listed; once the inventory is cleared
        ' none are, yet the theme change is still logged.
        inventory.Remove("Pebbles")
        inventory.Remove("Moss")
        themes.SelectedIndex = 1
        Assert.Equal({"Botanical Bliss", "Desert Oasis"}, templates.Items.Cast(Of String).ToArray)
        Assert.Contains("Workshop theme updated to: Desert Oasis", LogText)
        ' Selecting a template before the next theme change checks that the template list is still
        ' rebuilt afterwards.
        templates.SelectedIndex = 0
        inventory.Clear()
        themes.SelectedIndex = 2
        Assert.Empty(templates.Items)
        Assert.Contains("Workshop theme updated to: Tropical Paradise", LogText)
    End Sub

    <Fact>
    Public Sub ChoosingATemplateShowsAndLogsIt()
        CType(Field("themeComboBox"), ComboBox).SelectedIndex = 0
        CType(Field("templateSelector"), ComboBox).SelectedIndex = 1
        Assert.Contains("Loaded template: Desert Oasis (Complexity: 2)", Notice)
        Assert.Contains("Template Desert Oasis selected", LogText)
    End Sub

    <Fact>
    Public Sub ChoosingADateSchedulesItOnceAndTheSameDateIsAConflict()
        Dim calendar As MonthCalendar = Field("scheduleCalendar")
        Dim day As New Date(2027, 3, 4)
        calendar.SetDate(day)
        CallPrivate("OnDateSelected", calendar, New DateRangeEventArgs(day, day))
        Assert.Contains("New workshop scheduled for 03/04/2027", LogText)
        ' A second call for the same day sets a conflict status and leaves a single scheduled
        ' entry.
        CallPrivate("OnDateSelected", calendar, New DateRangeEventArgs(day, day))
        Assert.StartsWith("Scheduling conflict detected", Notice)
        Assert.Equal(1, Field("workshopSchedule").Count)
    End Sub

    <Fact>
    Public Sub OrderMaterialsRestocksLowMaterialsThatASupplierLists()
        Shown()
        Dim inventory As Dictionary(Of String, Integer) = Field("inventory")
        ' Moss at 9 is restocked by 50 to 59, while Pebbles at 3 stays unchanged because the only
        ' defined supplier lists Moss alone.
        inventory("Moss") = 9
        inventory("Pebbles") = 3
        CallPrivate("DefineMaterialSupplier", "Green Supply", "orders@green.example", New List(Of String) From {"Moss"})
        CType(Field("materialOrderButton"), Button).PerformClick()
        Assert.Equal(59, inventory("Moss"))
        Assert.Equal(3, inventory("Pebbles"))
        Assert.Contains("Moss: 59", CType(Field("inventoryListBox"), ListBox).Items.Cast(Of String))
    End Sub

    <Fact>
    Public Sub RegisterParticipantFillsTheGridUntilCapacity()
        Shown()
        For i = 1 To 20
            app.RegisterParticipant("Guest " & i, "guest" & i & "@example.com", "Desert Oasis")
        Next
        Assert.Equal(20, CType(Field("participantGrid"), DataGridView).Rows.Count)
        ' The 21st registration is rejected: the list stays at 20 and the status label reports
        ' capacity.
        app.RegisterParticipant("Late Guest", "late@example.com", "Desert Oasis")
        Assert.Equal(20, Field("participantList").Count)
        Assert.StartsWith("Registration failed: Workshop at capacity", Notice)
    End Sub

    <Fact>
    Public Sub EditingTheLastGridRowUpdatesThatParticipant()
        Shown()
        app.RegisterParticipant("Ann", "ann@example.com", "Botanical Bliss")
        app.RegisterParticipant("Ben", "ben@example.com", "Botanical Bliss")
        Dim grid As DataGridView = Field("participantGrid")
        ' BeginEdit needs a current cell; EndEdit commits the typed text, which must reach
        ' participantList(1).
        grid.CurrentCell = grid.Rows(1).Cells("Name")
        Assert.True(grid.BeginEdit(True))
        grid.EditingControl.Text = "Benjamin"
        grid.EndEdit()
        Assert.Equal("Benjamin", Field("participantList")(1).Name)
        Assert.Contains("Participant data modified in grid", LogText)
    End Sub

    <Fact>
    Public Sub SummaryReportsParticipantsScheduleInventoryAndFeedback()
        app.RegisterParticipant("Ann", "ann@example.com", "Botanical Bliss")
        CallPrivate("ScheduleWorkshop", New Date(2027, 1, 8))
        CallPrivate("RecordParticipantFeedback", "p1", 4, "Lovely")
        Dim report = app.GenerateWorkshopSummaryReport()
        Assert.Contains("Participants: 1/20", report)
        Assert.Contains("Scheduled Workshops: 1", report)
        Assert.Contains("Inventory Status: Adequate", report)
        Assert.Contains("Average Rating: 4.00/5", report)
        ' Lowering Moss to 2 turns the inventory status from Adequate to Low on the next report.
        CType(Field("inventory"), Dictionary(Of String, Integer))("Moss") = 2
        Assert.Contains("Inventory Status: Low", app.GenerateWorkshopSummaryReport())
    End Sub

    <Fact>
    Public Sub UpdateUserSuppliersHoldsTheSupplierItIsHanded()
        app.UpdateUserSuppliers(New MainWindow.Supplier With {.SupplierID = "S1", .Name = "Moss & More", .MaterialsProvided = New List(Of String) From {"Moss"}})
        Dim held As List(Of MainWindow.Supplier) = Field("UserSuppliers")
        ' Single throws unless exactly one supplier is held.
        Assert.Equal("Moss & More", held.Single().Name)
    End Sub
End Class
