' Runs a single floral terrarium workshop from one window: participants, material stock, supplier
' restocking, dated sessions, tiered fees, feedback and an activity log all live in in-memory
' collections on this class. Grid, calendar, combo box and button events call into helper routines
' that change those collections, redraw the matching control and then call LogActivity. Each
' notice goes through DisplayNotification, which keeps only the two newest lines. LogActivity
' redraws the log box and purges old entries on every call, so the log view always reflects the
' latest action. The controls are placed by InitializeUserInterface, and handlers must be attached
' once by AttachEventHandlers.
Imports System.Text
Imports System.Net.Mail

Partial Public Class MainWindow

    ''' <summary>
    ''' Set to a fresh GUID string by SetupWorkshopSession and printed in both reports.
    ''' </summary>
    Private workshopID As String
    Private workshopTheme As String = "Default Floral Theme"
    ''' <summary>
    ''' Held at no more than maxParticipants entries by RegisterParticipant, and matched by ID from
    ''' the grid or by Name from the fee and payment routines.
    ''' </summary>
    Private participantList As New List(Of Participant)
    ''' <summary>
    ''' Maps a material name to its unit count. Template materials are looked up here by the same
    ''' names, so the spellings must agree.
    ''' </summary>
    Private inventory As New Dictionary(Of String, Integer)
    ''' <summary>
    ''' Maps a session date to the theme that was active when it was scheduled. The SortedList keeps
    ''' the dates in ascending order and allows no duplicate date.
    ''' </summary>
    Private workshopSchedule As New SortedList(Of DateTime, String)
    ''' <summary>
    ''' Maps a tier name to its pre-discount, pre-tax price. SetupWorkshopSession fills it.
    ''' </summary>
    Private pricingTiers As New Dictionary(Of String, Decimal)
    Private feedbackRecords As New List(Of ParticipantFeedback)
    Private materialSuppliers As New List(Of Supplier)
    Private workshopTemplates As New Dictionary(Of String, WorkshopTemplate)
    Private sessionLogs As New List(Of SessionLog)

    ''' <summary>
    ''' The window and controls are created along with the class. InitializeUserInterface only
    ''' positions them and adds them to mainForm.
    ''' </summary>
    Private mainForm As New Form
    Private participantGrid As New DataGridView
    Private inventoryListBox As New ListBox
    Private scheduleCalendar As New MonthCalendar
    Private themeComboBox As New ComboBox
    Private feedbackTextBox As New TextBox
    Private materialOrderButton As New Button
    Private templateSelector As New ComboBox
    Private logDisplay As New RichTextBox
    Private statusLabel As New Label

    Private maxParticipants As Integer = 20
    Private workshopDurationHours As Double = 2.5
    Private basePrice As Decimal = 49.99D
    ''' <summary>
    ''' A material counts as low only when strictly below this value, both for alerts and for
    ''' reordering.
    ''' </summary>
    Private inventoryThreshold As Integer = 10
    Private feedbackThreshold As Integer = 5
    Private supplierLeadTimeDays As Integer = 7
    Private templateComplexityLimit As Integer = 3
    ''' <summary>
    ''' Entries older than this many days are dropped by PurgeOldLogs.
    ''' </summary>
    Private logRetentionDays As Integer = 30
    ''' <summary>
    ''' Both rates are fractions, not percentages. CalculateWorkshopFee converts them to Decimal
    ''' before applying them.
    ''' </summary>
    Private discountRate As Double = 0.1
    Private taxRate As Double = 0.08

    ''' <summary>
    ''' Resets every per-session collection except pricingTiers, which only gets the two tiers
    ''' added. Standard is 49.99 and Premium is 49.99 × 1.5 = 74.985.
    ''' </summary>
    Private Sub SetupWorkshopSession()
        workshopID = Guid.NewGuid.ToString
        workshopTheme = "Botanical Bliss"
        participantList.Clear()
        inventory.Clear()
        workshopSchedule.Clear()
        pricingTiers.Add("Standard", basePrice)
        pricingTiers.Add("Premium", basePrice * 1.5D)
        feedbackRecords.Clear()
        materialSuppliers.Clear()
        workshopTemplates.Clear()
        ' The logs are cleared before the first LogActivity call, so the initialization entry
        ' becomes the first entry of the new session.
        sessionLogs.Clear()
        LogActivity("Workshop Initialized", "New workshop session created with ID: " & workshopID)
    End Sub

    ''' <summary>
    ''' Fixed absolute layout on a non-resizable 800×600 window. The coordinates assume that size.
    ''' </summary>
    Private Sub InitializeUserInterface()
        mainForm.Text = "Floral Terrarium Workshop Manager"
        mainForm.Size = New Size(800, 600)
        mainForm.FormBorderStyle = FormBorderStyle.FixedSingle
        mainForm.MaximizeBox = False

        participantGrid.Location = New Point(10, 10)
        participantGrid.Size = New Size(380, 200)
        participantGrid.AutoGenerateColumns = True
        mainForm.Controls.Add(participantGrid)

        inventoryListBox.Location = New Point(400, 10)
        inventoryListBox.Size = New Size(380, 200)
        mainForm.Controls.Add(inventoryListBox)

        scheduleCalendar.Location = New Point(10, 220)
        mainForm.Controls.Add(scheduleCalendar)

        themeComboBox.Location = New Point(10, 350)
        themeComboBox.Size = New Size(200, 30)
        ' The first two names match the keys that ConfigureWorkshopTemplates adds. Choosing one
        ' sets workshopTheme, which later dates are scheduled under.
        themeComboBox.Items.AddRange(New Object() {"Botanical Bliss", "Desert Oasis", "Tropical Paradise"})
        mainForm.Controls.Add(themeComboBox)

        feedbackTextBox.Location = New Point(220, 350)
        feedbackTextBox.Size = New Size(200, 60)
        feedbackTextBox.Multiline = True
        mainForm.Controls.Add(feedbackTextBox)

        materialOrderButton.Location = New Point(430, 350)
        materialOrderButton.Size = New Size(100, 30)
        materialOrderButton.Text = "Order Materials"
        mainForm.Controls.Add(materialOrderButton)

        templateSelector.Location = New Point(540, 350)
        templateSelector.Size = New Size(200, 30)
        mainForm.Controls.Add(templateSelector)

        statusLabel.Location = New Point(430, 385)
        statusLabel.Size = New Size(350, 35)
        mainForm.Controls.Add(statusLabel)

        logDisplay.Location = New Point(10, 420)
        logDisplay.Size = New Size(770, 150)
        logDisplay.ReadOnly = True
        mainForm.Controls.Add(logDisplay)
    End Sub

    ''' <summary>
    ''' AddHandler adds a new subscription each time, so this must run only once, or every handler
    ''' would fire once per call.
    ''' </summary>
    Private Sub AttachEventHandlers()
        AddHandler themeComboBox.SelectedIndexChanged, AddressOf OnThemeChanged
        AddHandler materialOrderButton.Click, AddressOf OnMaterialOrderClicked
        AddHandler scheduleCalendar.DateSelected, AddressOf OnDateSelected
        AddHandler participantGrid.CellValueChanged, AddressOf OnParticipantDataChanged
        AddHandler templateSelector.SelectedIndexChanged, AddressOf OnTemplateSelected
    End Sub

    Private Sub OnThemeChanged(ByVal sender As Object, ByVal e As EventArgs)
        workshopTheme = themeComboBox.SelectedItem.ToString
        DisplayNotification("Theme changed to: " & workshopTheme)
        ' The template list is rebuilt here, and clearing its items resets templateSelector's
        ' selection.
        LoadThemeSpecificTemplates()
        LogActivity("Theme Change", "Workshop theme updated to: " & workshopTheme)
    End Sub

    Private Sub OnMaterialOrderClicked(ByVal sender As Object, ByVal e As EventArgs)
        PlaceMaterialOrder()
        UpdateInventoryDisplay()
        DisplayNotification("Material order placed successfully")
    End Sub

    Private Sub OnDateSelected(ByVal sender As Object, ByVal e As DateRangeEventArgs)
        Dim selectedDate As DateTime = scheduleCalendar.SelectionStart
        ScheduleWorkshop(selectedDate)
    End Sub

    ''' <summary>
    ''' Fires per edited cell, but UpdateParticipantData rereads every row, so one edit rewrites all
    ''' matched participants from the grid.
    ''' </summary>
    Private Sub OnParticipantDataChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        UpdateParticipantData()
        DisplayNotification("Participant data updated")
        LogActivity("Participant Update", "Participant data modified in grid")
    End Sub

    ''' <summary>
    ''' Clearing or refilling templateSelector's items can raise this event with no item selected.
    ''' Both LoadWorkshopTemplate and this line check SelectedItem for Nothing.
    ''' </summary>
    Private Sub OnTemplateSelected(ByVal sender As Object, ByVal e As EventArgs)
        LoadWorkshopTemplate()
        If templateSelector.SelectedItem IsNot Nothing Then DisplayNotification("Template selected: " & templateSelector.SelectedItem.ToString)
    End Sub

    Private Function GenerateSecureID() As String
        ' The "N" format gives 32 hex digits with no hyphens. The first 12 are kept and
        ' upper-cased.
        Return Guid.NewGuid.ToString("N").Substring(0, 12).ToUpper
    End Function

    ''' <summary>
    ''' The record is built before the capacity check. At the limit of 20 it is simply dropped, and
    ''' only a failure notice is shown, with no log entry.
    ''' </summary>
    Public Sub RegisterParticipant(ByVal name As String, ByVal email As String, ByVal theme As String)
        Dim newParticipant As Participant
        ' A participant ID is the first 8 hex digits of a new GUID. UpdateParticipantData matches
        ' grid rows back to participants by this value.
        newParticipant.ID = Guid.NewGuid.ToString("N").Substring(0, 8)
        newParticipant.Name = name
        newParticipant.Email = email
        newParticipant.RegisteredDate = DateTime.Now
        newParticipant.ThemePreference = theme
        newParticipant.PaymentStatus = False

        If participantList.Count < maxParticipants Then
            participantList.Add(newParticipant)
            RefreshParticipantDisplay()
            DisplayNotification("Participant registered: " & name)
            LogActivity("Participant Registration", "New participant: " & name & " registered")
        Else
            DisplayNotification("Registration failed: Workshop at capacity")
        End If
    End Sub

    ''' <summary>
    ''' The grid shows projected copies, not the Participant values themselves. Their property names
    ''' (ID, Name, Email, Registered, Theme, Paid) become the column names that
    ''' UpdateParticipantData reads. Grid edits only reach participantList when
    ''' UpdateParticipantData copies them back.
    ''' </summary>
    Private Sub RefreshParticipantDisplay()
        ' Clearing the source first makes the grid rebind, even though a new list is assigned
        ' right after.
        participantGrid.DataSource = Nothing
        participantGrid.DataSource = New BindingSource(participantList.Select(Function(p) New With {
            .ID = p.ID,
            .Name = p.Name,
            .Email = p.Email,
            .Registered = p.RegisteredDate,
            .Theme = p.ThemePreference,
            .Paid = p.PaymentStatus
        }).ToList, Nothing)
    End Sub

    Private Sub UpdateParticipantData()
        ' Every row is a participant: bound to a list, the grid has no empty new-row placeholder.
        ' Rows whose ID matches no participant are ignored.
        For i As Integer = 0 To participantGrid.Rows.Count - 1
            Dim row As DataGridViewRow = participantGrid.Rows(i)
            ' FindIndex returns -1 when no participant has the row's ID, and the If below skips
            ' such rows.
            Dim index As Integer = participantList.FindIndex(Function(p) p.ID = row.Cells("ID").Value.ToString)
            If index >= 0 Then
                ' The whole record is rebuilt from the row's cells. CDate and CBool turn the
                ' Registered and Paid cell values back into their field types.
                participantList(index) = New Participant With {
                    .ID = row.Cells("ID").Value.ToString,
                    .Name = row.Cells("Name").Value.ToString,
                    .Email = row.Cells("Email").Value.ToString,
                    .RegisteredDate = CDate(row.Cells("Registered").Value),
                    .ThemePreference = row.Cells("Theme").Value.ToString,
                    .PaymentStatus = CBool(row.Cells("Paid").Value)
                }
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds the starting stock. Every count here is above inventoryThreshold (10), so a fresh
    ''' inventory has no low items.
    ''' </summary>
    Private Sub LoadInitialInventory()
        inventory.Add("Glass Container", 50)
        inventory.Add("Succulents", 100)
        inventory.Add("Moss", 75)
        inventory.Add("Pebbles", 200)
        inventory.Add("Mini Figurines", 30)
        UpdateInventoryDisplay()
        LogActivity("Inventory Configured", "Initial inventory setup completed")
    End Sub

    ''' <summary>
    ''' Rebuilds the list box from scratch as "name: count" lines, so it must be called after each
    ''' inventory change.
    ''' </summary>
    Private Sub UpdateInventoryDisplay()
        inventoryListBox.Items.Clear()
        For Each item In inventory
            inventoryListBox.Items.Add(String.Format("{0}: {1}", item.Key, item.Value))
        Next
    End Sub

    ''' <summary>
    ''' Stops at the first material below the threshold. At most one low-stock alert is shown per
    ''' call, and False means at least one material is low.
    ''' </summary>
    Private Function CheckInventoryLevels() As Boolean
        For Each item In inventory
            If item.Value < inventoryThreshold Then
                DisplayNotification(String.Format("Low inventory alert: {0} at {1}", item.Key, item.Value))
                Return False
            End If
        Next
        Return True
    End Function

    Private Sub PlaceMaterialOrder()
        ' The low items are snapshotted with ToList before the loop, because the loop writes
        ' counts back into inventory.
        Dim lowItems = inventory.Where(Function(i) i.Value < inventoryThreshold).ToList
        For Each item In lowItems
            ' Takes the first registered supplier whose MaterialsProvided list names the material.
            Dim supplier = materialSuppliers.FirstOrDefault(Function(s) s.MaterialsProvided.Contains(item.Key))
            ' No match yields a default Supplier with no SupplierID. That material is then left as
            ' it is, with no log entry.
            If supplier.SupplierID IsNot Nothing Then
                ' Restocks by a fixed 50 units whatever the shortfall. For example, Moss at 4
                ' becomes 54.
                inventory(item.Key) += 50
                LogActivity("Material Order", String.Format("Ordered 50 units of {0} from {1}", item.Key, supplier.Name))
            End If
        Next
        UpdateInventoryDisplay()
    End Sub

    ''' <summary>
    ''' The supplier ID is the first 8 hex digits of a new GUID. The materials list is stored as
    ''' passed, and PlaceMaterialOrder later searches it by material name.
    ''' </summary>
    Private Sub DefineMaterialSupplier(ByVal name As String, ByVal email As String, ByVal materials As List(Of String))
        Dim newSupplier As Supplier
        newSupplier.SupplierID = Guid.NewGuid.ToString("N").Substring(0, 8)
        newSupplier.Name = name
        newSupplier.ContactEmail = email
        newSupplier.MaterialsProvided = materials
        materialSuppliers.Add(newSupplier)
        LogActivity("Supplier Added", String.Format("New supplier: {0} added", name))
    End Sub

    Private Sub ScheduleWorkshop(ByVal workshopDate As DateTime)
        ' The calendar's SelectionStart is used as the key. A date that is already booked keeps
        ' its original theme, and only a conflict notice is shown.
        If Not workshopSchedule.ContainsKey(workshopDate) Then
            workshopSchedule.Add(workshopDate, workshopTheme)
            DisplayNotification(String.Format("Workshop scheduled for {0:MM/dd/yyyy}", workshopDate))
            LogActivity("Workshop Scheduled", String.Format("New workshop scheduled for {0:MM/dd/yyyy}", workshopDate))
        Else
            DisplayNotification("Scheduling conflict detected")
        End If
    End Sub

    ''' <summary>
    ''' Applies the discount before tax. Example: Standard 49.99, registered over 7 days ago, gives
    ''' a discount of 4.999, leaving 44.991, plus tax of 3.59928, for 48.59028. Registered within
    ''' the last 7 days, it is 49.99 × 1.08 = 53.9892. The total is not rounded to cents.
    ''' </summary>
    Private Function CalculateWorkshopFee(ByVal participantName As String, ByVal pricingTier As String) As Decimal
        ' The tier must be a key in pricingTiers, otherwise
        ' the lookup throws KeyNotFoundException.
        Dim tierPrice As Decimal = pricingTiers(pricingTier)
        ' Matches by Name, so when several participants share a name, the first one in the list is
        ' used.
        Dim participant As Participant = participantList.FirstOrDefault(Function(p) p.Name = participantName)
        Dim discount As Decimal = 0D

        ' The discount applies only when registration is strictly more than seven days before now.
        If participant.RegisteredDate < DateTime.Now.AddDays(-7) Then
            discount = tierPrice * CDec(Me.discountRate)
        End If

        Dim priceAfterDiscount As Decimal = tierPrice - discount
        Dim tax As Decimal = priceAfterDiscount * CDec(Me.taxRate)
        Dim totalCost As Decimal = priceAfterDiscount + tax

        LogActivity("Fee Calculation", String.Format("Calculated fee for {0}: ${1}", participantName, totalCost))
        Return totalCost
    End Function

    Private Sub ProcessParticipantPayment(ByVal participantName As String, ByVal pricingTier As String)
        ' The fee is computed first, so an unknown tier throws from CalculateWorkshopFee before
        ' any participant is changed.
        Dim feeAmount As Decimal = CalculateWorkshopFee(participantName, pricingTier)
        Dim index As Integer = participantList.FindIndex(Function(p) p.Name = participantName)
        If index >= 0 Then
            ' The participant is replaced with a copy of its own fields in which only
            ' PaymentStatus is set to True.
            participantList(index) = New Participant With {
                .ID = participantList(index).ID,
                .Name = participantList(index).Name,
                .Email = participantList(index).Email,
                .RegisteredDate = participantList(index).RegisteredDate,
                .ThemePreference = participantList(index).ThemePreference,
                .PaymentStatus = True
            }
            ' The grid holds copies, so it is redrawn to show the new Paid value.
            RefreshParticipantDisplay()
            DisplayNotification(String.Format("Payment of ${0} processed for participant {1}", feeAmount, participantName))
            LogActivity("Payment Processed", String.Format("Payment of ${0} for participant {1}", feeAmount, participantName))
        End If
    End Sub

    ''' <summary>
    ''' Adds two templates keyed by TemplateName, matching the first two theme combo box entries.
    ''' Dictionary.Add throws on a key that is already present.
    ''' </summary>
    Private Sub ConfigureWorkshopTemplates()
        Dim template1 As WorkshopTemplate
        template1.TemplateName = "Botanical Bliss"
        template1.Materials = New List(Of String) From {"Glass Container", "Succulents", "Moss"}
        template1.ComplexityLevel = 1
        template1.Instructions = "Layer moss, add succulents, seal container"
        template1.EstimatedTimeMinutes = 60
        workshopTemplates.Add(template1.TemplateName, template1)

        Dim template2 As WorkshopTemplate
        template2.TemplateName = "Desert Oasis"
        template2.Materials = New List(Of String) From {"Glass Container", "Pebbles", "Succulents"}
        template2.ComplexityLevel = 2
        template2.Instructions = "Arrange pebbles, plant succulents, add sand"
        template2.EstimatedTimeMinutes = 75
        workshopTemplates.Add(template2.TemplateName, template2)

        ' Empties the selector. Templates only appear there after LoadThemeSpecificTemplates runs
        ' on a theme change.
        ClearTemplateSelection()
        LogActivity("Templates Loaded", "Default templates initialized")
    End Sub

    ''' <summary>
    ''' Lists each template with at least one material that is a key in inventory, whatever its
    ''' count. The selected theme itself is not part of the test.
    ''' </summary>
    Private Sub LoadThemeSpecificTemplates()
        templateSelector.Items.Clear()
        For Each template In workshopTemplates
            If template.Value.Materials.Any(Function(m) inventory.ContainsKey(m)) Then
                templateSelector.Items.Add(template.Key)
            End If
        Next
        DisplayNotification("Theme-specific templates loaded")
    End Sub

    Private Sub ClearTemplateSelection()
        templateSelector.Items.Clear()
    End Sub

    ''' <summary>
    ''' Only reports the chosen template in a notice and a log entry. A name that is not a template
    ''' key is ignored.
    ''' </summary>
    Private Sub LoadWorkshopTemplate()
        If templateSelector.SelectedItem IsNot Nothing Then
            Dim selectedTemplate As String = templateSelector.SelectedItem.ToString
            If workshopTemplates.ContainsKey(selectedTemplate) Then
                Dim template As WorkshopTemplate = workshopTemplates(selectedTemplate)
                DisplayNotification(String.Format("Loaded template: {0} (Complexity: {1})", template.TemplateName, template.ComplexityLevel))
                LogActivity("Template Loaded", String.Format("Template {0} selected", selectedTemplate))
            End If
        End If
    End Sub

    Private Sub RecordParticipantFeedback(ByVal participantID As String, ByVal rating As Integer, ByVal comments As String)
        Dim newFeedback As ParticipantFeedback
        newFeedback.ParticipantID = participantID
        ' Clamps the rating into 1–5. For example, 7 is stored as 5 and 0 as 1.
        newFeedback.Rating = Math.Max(1, Math.Min(5, rating))
        newFeedback.Comments = comments
        newFeedback.SubmissionDate = DateTime.Now

        feedbackRecords.Add(newFeedback)
        DisplayNotification(String.Format("Feedback recorded for participant {0}", participantID))
        LogActivity("Feedback Recorded", String.Format("Feedback from {0}: {1}/5", participantID, rating))
    End Sub

    Private Function GenerateFeedbackAnalysis() As String
        ' Average throws on an empty sequence, so an empty feedback list returns a fixed text
        ' instead.
        If feedbackRecords.Count = 0 Then
            Return "No feedback available"
        Else
            ' Example: ratings 5, 4 and 2 give an average of 3.67, two high ratings and one low. A
            ' rating of 3 is in neither count.
            Dim averageRating As Double = feedbackRecords.Average(Function(f) f.Rating)
            Dim highRatings As Integer = feedbackRecords.Where(Function(f) f.Rating >= 4).Count
            Dim lowRatings As Integer = feedbackRecords.Where(Function(f) f.Rating <= 2).Count

            Dim analysis As String = String.Format("Feedback Analysis:{0}", vbCrLf) &
                String.Format("Average Rating: {0:F2}/5{1}", averageRating, vbCrLf) &
                String.Format("High Ratings (4-5): {0}{1}", highRatings, vbCrLf) &
                String.Format("Low Ratings (1-2): {0}{1}", lowRatings, vbCrLf) &
                String.Format("Total Responses: {0}", feedbackRecords.Count)

            LogActivity("Feedback Analysis", "Generated feedback analysis report")
            Return analysis
        End If
    End Function

    ''' <summary>
    ''' Each call adds an entry stamped with the current time and the OS user name, then redraws the
    ''' log view and purges old entries.
    ''' </summary>
    Private Sub LogActivity(ByVal activity As String, Optional ByVal details As String = "")
        Dim logEntry As SessionLog
        logEntry.SessionDate = DateTime.Now
        logEntry.Activity = activity
        logEntry.Details = details
        logEntry.UserID = Environment.UserName
        sessionLogs.Add(logEntry)
        DisplayLogs()
        PurgeOldLogs()
    End Sub

    Private Sub DisplayLogs()
        logDisplay.Clear()
        ' Shows at most the 50 newest entries, newest first. Older entries stay in sessionLogs
        ' until they are purged.
        For Each log In sessionLogs.OrderByDescending(Function(l) l.SessionDate).Take(50)
            logDisplay.AppendText(String.Format("[{0:MM/dd/yyyy HH:mm}] {1}: {2}{3}", log.SessionDate, log.Activity, log.Details, vbCrLf))
        Next
    End Sub

    ''' <summary>
    ''' The call to LogActivity below re-enters this routine. The new entry is stamped now and the
    ''' old ones are already gone, so the inner purge removes nothing and the recursion stops after
    ''' one level.
    ''' </summary>
    Private Sub PurgeOldLogs()
        Dim cutoffDate As DateTime = DateTime.Now.AddDays(-logRetentionDays)
        ' Drops every entry stamped more than logRetentionDays (30) days before now.
        Dim removedCount As Integer = sessionLogs.RemoveAll(Function(l) l.SessionDate < cutoffDate)
        DisplayLogs()
        If removedCount > 0 Then
            LogActivity("Log Purge", String.Format("Removed logs older than {0} days", logRetentionDays))
        End If
    End Sub

    Private Sub DisplayNotification(ByVal message As String)
        ' Newest first: one action may raise several notices, so the one before it stays in view.
        statusLabel.Text = String.Join(vbCrLf, (message & vbCrLf & statusLabel.Text).Split({vbCrLf}, StringSplitOptions.None).Take(2))
    End Sub

    ''' <summary>
    ''' The status text comes from CheckInventoryLevels, which may also show a low-stock notice.
    ''' GenerateFeedbackAnalysis logs its own entry, which lands before the summary entry.
    ''' </summary>
    Public Function GenerateWorkshopSummaryReport() As String
        Dim participantCount As Integer = participantList.Count
        Dim scheduledWorkshops As Integer = workshopSchedule.Count
        Dim inventoryStatus As String = If(CheckInventoryLevels(), "Adequate", "Low")
        Dim feedbackSummary As String = GenerateFeedbackAnalysis()

        Dim report As String = String.Format("Workshop Summary:{0}", vbCrLf) &
                              String.Format("ID: {0}{1}", workshopID, vbCrLf) &
                              String.Format("Theme: {0}{1}", workshopTheme, vbCrLf) &
                              String.Format("Participants: {0}/{1}{2}", participantCount, maxParticipants, vbCrLf) &
                              String.Format("Scheduled Workshops: {0}{1}", scheduledWorkshops, vbCrLf) &
                              String.Format("Inventory Status: {0}{1}", inventoryStatus, vbCrLf) &
                              String.Format("Feedback: {0}", feedbackSummary)

        LogActivity("Summary Generated", "Workshop summary report created")
        Return report
    End Function

    ''' <summary>
    ''' MailAddress throws on input it cannot parse, which maps to False.
    ''' </summary>
    Private Function ValidateEmail(ByVal email As String) As Boolean
        Try
            Dim addr As New MailAddress(email)
            Return addr.Address = email
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub SendWorkshopConfirmation(ByVal participantName As String)
        Dim participant = participantList.FirstOrDefault(Function(p) p.Name = participantName)
        ' A participant with no ID stands for "no name matched", and then nothing happens.
        If participant.ID IsNot Nothing Then
            Dim subject As String = "Floral Terrarium Workshop Confirmation"
            Dim body As String = String.Format("Dear {0},{1}", participant.Name, vbCrLf) &
                                String.Format("Thank you for registering for our {0} workshop!{1}", workshopTheme, vbCrLf) &
                                String.Format("Details:{0}", vbCrLf) &
                                String.Format("Date: {0:MM/dd/yyyy}{1}", workshopSchedule.Keys.FirstOrDefault(), vbCrLf) &
                                String.Format("Theme: {0}{1}", participant.ThemePreference, vbCrLf) &
                                "Please arrive 15 minutes early. We look forward to seeing you!"

            DisplayNotification(String.Format("Confirmation email sent to {0}", participant.Email))
            LogActivity("Email Sent", String.Format("Confirmation email sent to {0}", participant.Name))
        End If
    End Sub

    ''' <summary>
    ''' Builds the report in sections: header, participants, inventory, schedule in date order, then
    ''' the feedback analysis text.
    ''' </summary>
    Private Sub GenerateComprehensiveReport()
        Dim report As New StringBuilder
        report.AppendLine("Floral Terrarium Workshop Report")
        report.AppendLine(String.Format("Generated: {0:MM/dd/yyyy HH:mm}", DateTime.Now))
        report.AppendLine(String.Format("Workshop ID: {0}", workshopID))
        report.AppendLine(String.Format("Theme: {0}", workshopTheme))
        report.AppendLine()
        report.AppendLine("Participants:")
        For Each p In participantList
            report.AppendLine(String.Format(" - {0} ({1}), Theme: {2}, Paid: {3}", p.Name, p.Email, p.ThemePreference, p.PaymentStatus))
        Next
        report.AppendLine()
        report.AppendLine("Inventory:")
        For Each item In inventory
            report.AppendLine(String.Format(" - {0}: {1}", item.Key, item.Value))
        Next
        report.AppendLine()
        report.AppendLine("Schedule:")
        For Each schedule In workshopSchedule
            report.AppendLine(String.Format(" - {0:MM/dd/yyyy}: {1}", schedule.Key, schedule.Value))
        Next
        report.AppendLine()
        report.AppendLine("Feedback Summary:")
        report.AppendLine(GenerateFeedbackAnalysis())
        DisplayNotification("Workshop report generated")
        LogActivity("Report Generated", "Comprehensive workshop report created")
    End Sub

    ''' <summary>
    ''' Multiplies the template's hours by 1 + 0.2 per complexity level and by 1 + 0.05 per
    ''' participant. Example: Botanical Bliss (60 min, level 1) with 4 participants gives 1 × 1.2 ×
    ''' 1.2 = 1.44 hours. An unknown template name returns the default 2.5.
    ''' </summary>
    Private Function CalculateWorkshopDuration(ByVal templateName As String) As Double
        If workshopTemplates.ContainsKey(templateName) Then
            Dim template As WorkshopTemplate = workshopTemplates(templateName)
            Dim baseDuration As Double = template.EstimatedTimeMinutes / 60
            Dim complexityFactor As Double = 1 + (template.ComplexityLevel * 0.2)
            Dim participantFactor As Double = 1 + (participantList.Count * 0.05)

            Dim totalDuration As Double = baseDuration * complexityFactor * participantFactor
            LogActivity("Duration Estimated", String.Format("Estimated duration for {0}: {1:F2} hours", templateName, totalDuration))
            ' The log line shows the unrounded value to two places, while the caller gets
            ' Math.Round to 2 decimals.
            Return Math.Round(totalDuration, 2)
        Else
            Return Me.workshopDurationHours
        End If
    End Function

    ''' <summary>
    ''' For each template, divides each material's stock by the participant count using integer
    ''' division. For example, 75 Moss among 20 participants gives 3 each.
    ''' </summary>
    Private Sub OptimizeMaterialUsage()
        For Each template In workshopTemplates.Values
            Dim materialUsage As New Dictionary(Of String, Integer)
            For Each material In template.Materials
                materialUsage(material) = inventory(material) \ participantList.Count
            Next
            Dim minUsage = materialUsage.Values.Min
            ' A value below 1 means a material has fewer units than there are participants. That
            ' triggers a notice and a reorder, and the reorder itself only restocks items below
            ' inventoryThreshold.
            If minUsage < 1 Then
                DisplayNotification(String.Format("Material optimization needed for {0}", template.TemplateName))
                PlaceMaterialOrder()
            End If
        Next
        LogActivity("Material Optimization", "Checked and optimized material usage")
    End Sub

End Class
