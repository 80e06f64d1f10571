' Administrative operations for the main window, all working on state the class shares:
' participantList, inventory, materialSuppliers, workshopSchedule, workshopTemplates, pricingTiers
' and the threshold and setting fields. Report methods read that state into a StringBuilder and
' return the text, while command methods check their input, change the state, and refresh the
' matching display where one exists. Completed operations usually end with a DisplayNotification
' for the user and a LogActivity entry, and the report methods log after building their text. The
' participant and supplier CSV readers accept the same column layouts that the export methods
' write. Lookups by ID signal "not found" with a plain message string or a zero rather than an
' exception.
Imports System.Text

Partial Public Class MainWindow

    ' Generates a report on material orders for low inventory items
    Private Function GenerateMaterialOrderReport() As String
        ' Build report on needed material orders
        Dim report As New System.Text.StringBuilder
        report.AppendLine("Material Order Report")
        report.AppendLine($"Generated: {Date.Now:MM/dd/yyyy HH:mm}")

        ' Identify low inventory items and suppliers
        For Each item In inventory.Where(Function(i) i.Value < inventoryThreshold)
            Dim supplier = materialSuppliers.FirstOrDefault(Function(s) s.MaterialsProvided.Contains(item.Key))
        Next

        Dim res = report.ToString
        LogActivity("Order Report", "Generated material order report")
        Return res
    End Function

    ' Creates a backup summary of workshop data
    Private Sub BackupWorkshopData()
        ' Simulate backup by creating a summary of workshop data
        Dim backupData As New System.Text.StringBuilder
        backupData.AppendLine("Workshop Data Backup")
        backupData.AppendLine($"Date: {Date.Now:MM/dd/yyyy HH:mm}")
        backupData.AppendLine($"Workshop ID: {workshopID}")

        ' Include participant and inventory data
        backupData.AppendLine("Participants:")
        For Each p In participantList
            backupData.AppendLine($" - {p.ID},{p.Name},{p.Email},{p.RegisteredDate},{p.ThemePreference},{p.PaymentStatus}")
        Next
        backupData.AppendLine("Inventory:")
        For Each item In inventory
            backupData.AppendLine($" - {item.Key},{item.Value}")
        Next

        ' Log backup
        DisplayNotification("Workshop data backed up")
        LogActivity("Data Backup", "Created workshop data backup")
    End Sub

    ' Validates workshop setup based on participants, inventory, and schedule
    Private Function ValidateWorkshopSetup() As Boolean
        ' Validates setup based on participants, inventory, and schedule
        Dim isValid As Boolean = True

        ' All three checks run even after one fails, so the user sees a separate notification for
        ' every problem, and a single log entry records the combined result.
        If participantList.Count = 0 Then
            DisplayNotification("Validation failed: No participants registered")
            isValid = False
        End If
        If Not CheckInventoryLevels() Then
            DisplayNotification("Validation failed: Insufficient inventory")
            isValid = False
        End If
        If workshopSchedule.Count = 0 Then
            DisplayNotification("Validation failed: No workshops scheduled")
            isValid = False
        End If

        LogActivity("Setup Validation", $"Workshop setup validation: {If(isValid, "Passed", "Failed")}")
        Return isValid
    End Function

    ' Sends notifications to suppliers for low inventory items
    Private Sub NotifySuppliersOfLowInventory()
        ' Send notifications to suppliers
        For Each item In inventory.Where(Function(i) i.Value < inventoryThreshold)
            ' When no supplier lists the material, FirstOrDefault gives a default Supplier with no
            ' SupplierID, so the test below means "a supplier was found". Only the first matching
            ' supplier is notified for each item.
            Dim supplier = materialSuppliers.FirstOrDefault(Function(s) s.MaterialsProvided.Contains(item.Key))
            If supplier.SupplierID IsNot Nothing Then
                ' Simulate sending notification
                DisplayNotification($"Low inventory notification sent for {item.Key} to {supplier.Name}")
                LogActivity("Low Inventory Notification", $"Notified {supplier.Name} about low {item.Key}")
            End If
        Next
    End Sub

    ' Generates participant statistics report
    Private Function GenerateParticipantStatistics() As String
        ' PaymentStatus is a Boolean, so this counts participants whose flag is True.
        Dim paidParticipants As Integer = participantList.Where(Function(p) p.PaymentStatus).Count
        ' Aggregate participant statistics
        Dim themeStats = participantList.GroupBy(Function(p) p.ThemePreference).ToDictionary(Function(g) g.Key, Function(g) g.Count)
        ' Generate report on participant statistics
        Dim report As New System.Text.StringBuilder
        report.AppendLine("Participant Statistics:")
        report.AppendLine($"Total Participants: {participantList.Count}")
        report.AppendLine($"Paid Participants: {paidParticipants}")
        report.AppendLine("Theme Preferences:")
        For Each theme In themeStats
            report.AppendLine($" - {theme.Key}: {theme.Value}")
        Next

        Dim res = report.ToString
        LogActivity("Participant Stats", "Generated participant statistics")
        Return res
    End Function

    ' Updates pricing tiers for workshop tickets
    Private Sub UpdatePricingTiers()
        ' Update pricing tiers
        pricingTiers.Clear()
        ' Premium and VIP are fixed multiples of basePrice. A basePrice of 100 gives Standard 100,
        ' Premium 150 and VIP 200.
        pricingTiers.Add("Standard", basePrice)
        pricingTiers.Add("Premium", basePrice * 1.5D)
        pricingTiers.Add("VIP", basePrice * 2.0D)
        DisplayNotification("Pricing tiers updated")
        LogActivity("Pricing Update", "Updated pricing tiers")
    End Sub

    ' Generates an invoice for a participant based on their tier
    Private Function GenerateInvoice(participantId As String, tier As String) As String
        Dim participant = participantList.FirstOrDefault(Function(p) p.ID = participantId)
        ' No participant matched when the returned record has no ID. Callers get this message text
        ' in place of an invoice.
        If participant.ID Is Nothing Then Return "Participant not found"

        ' Calculate total due based on tier
        Dim totalDue = CalculateWorkshopFee(participant.Name, tier)

        ' Generate invoice text
        Dim invoice As New System.Text.StringBuilder
        invoice.AppendLine("Floral Terrarium Workshop Invoice")
        invoice.AppendLine($"Participant: {participant.Name}")
        invoice.AppendLine($"Email: {participant.Email}")
        invoice.AppendLine($"Workshop ID: {workshopID}")
        invoice.AppendLine($"Tier: {tier}")
        ' The "$" before the brace is literal text, and F2 rounds to two decimals, so 150 prints
        ' as "$150.00".
        invoice.AppendLine($"Total Due: ${totalDue:F2}")
        invoice.AppendLine($"Date: {Date.Now:MM/dd/yyyy}")

        Dim res = invoice.ToString
        DisplayNotification($"Invoice generated for {participant.Name}")
        LogActivity("Invoice Generated", $"Created invoice for {participantId}")
        Return res
    End Function

    ' Exports participant data in CSV format
    Private Sub ExportParticipantData()
        ' Simulate CSV export of participant data
        Dim records As New System.Text.StringBuilder
        records.AppendLine("ParticipantID,Name,Email,RegisteredDate,ThemePreference,PaymentStatus")
        For Each p In participantList
            records.AppendLine($"{p.ID},{p.Name},{p.Email},{p.RegisteredDate},{p.ThemePreference},{p.PaymentStatus}")
        Next
        DisplayNotification("Participant data exported")
        LogActivity("Data Export", "Exported participant data to CSV")
    End Sub

    ' Checks if the workshop is under the maximum participant capacity
    Private Function CheckCapacity() As Boolean
        ' Check if under capacity
        Dim isWithinCapacity = participantList.Count <= maxParticipants
        DisplayNotification($"Workshop capacity: {participantList.Count}/{maxParticipants}")
        LogActivity("Capacity Check", $"Checked workshop capacity: {If(isWithinCapacity, "Within", "Exceeds")}")
        Return isWithinCapacity
    End Function

    ' Cancels a scheduled workshop on a specific date
    Private Sub CancelWorkshop(workshopDate As Date)
        ' The match is on the full Date value including its time, so a date whose time differs
        ' from the scheduled entry is reported as not found.
        If workshopSchedule.ContainsKey(workshopDate) Then
            workshopSchedule.Remove(workshopDate)
            DisplayNotification($"Workshop on {workshopDate:MM/dd/yyyy} cancelled")
            LogActivity("Workshop Cancelled", $"Cancelled workshop on {workshopDate:MM/dd/yyyy}")
        Else
            DisplayNotification("No workshop found on specified date")
        End If
    End Sub

    ' Retrieves available workshop themes
    Private Function GetAvailableThemes() As List(Of String)
        ' Return available themes
        Dim themes As New List(Of String) From {"Botanical Bliss", "Desert Oasis", "Tropical Paradise", "Zen Garden"}
        LogActivity("Themes Retrieved", "Fetched available workshop themes")
        Return themes
    End Function

    ' Updates the workshop theme
    Private Sub UpdateWorkshopTheme(theme As String)
        ' Update workshop theme
        If GetAvailableThemes().Contains(theme) Then
            ' The field is assigned before the combo box so that both hold the same theme once the
            ' call returns.
            workshopTheme = theme
            themeComboBox.SelectedItem = theme
            DisplayNotification($"Workshop theme updated to {theme}")
            LogActivity("Theme Updated", $"Workshop theme changed to {theme}")
        Else
            DisplayNotification("Invalid theme selected")
        End If
    End Sub

    ' Calculates material cost for a workshop template
    Private Function CalculateMaterialCost(templateName As String) As Decimal
        ' Calculate material cost for a template
        If Not workshopTemplates.ContainsKey(templateName) Then Return 0
        Dim template = workshopTemplates(templateName)
        Dim totalCost As Decimal = 0
        Dim materialPrices As New Dictionary(Of String, Decimal) From {
            {"Glass Container", 5.0D}, {"Succulents", 3.0D}, {"Moss", 1.5D}, {"Pebbles", 0.5D}, {"Mini Figurines", 2.0D}
        }
        ' A material is added once for each time it appears in the template, and materials missing
        ' from the price table add nothing. For example, Glass Container, Moss and Pebbles give
        ' 5.0 + 1.5 + 0.5 = 7.0.
        For Each material In template.Materials
            If materialPrices.ContainsKey(material) Then
                totalCost += materialPrices(material)
            End If
        Next
        LogActivity("Material Cost", $"Calculated material cost for {templateName}: ${totalCost}")
        Return totalCost
    End Function

    ' Imports participant data from a CSV format string
    Private Sub ImportParticipantData(csvData As String)
        ' Simulate CSV import of participant data
        Dim lines = csvData.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        ' Starting at index 1 always skips the first remaining line, whatever it contains, so the
        ' data must begin with a header row.
        For i As Integer = 1 To lines.Length - 1 ' Skip header
            Dim fields = lines(i).Split(","c)
            ' Rows without exactly six comma-separated fields are skipped without notice, which
            ' includes any row with a comma inside a name.
            If fields.Length = 6 Then
                ' Date.Parse and Boolean.Parse throw on values they cannot read, which stops the
                ' import partway through. Rows already added stay in the list.
                ' ExportParticipantData writes PaymentStatus as True or False, which Boolean.Parse
                ' accepts.
                Dim participant As New Participant With {
                    .ID = fields(0),
                    .Name = fields(1),
                    .Email = fields(2),
                    .RegisteredDate = Date.Parse(fields(3)),
                    .ThemePreference = fields(4),
                    .PaymentStatus = Boolean.Parse(fields(5))
                }
                ' No check is made for an existing ID, so importing the same rows twice adds the
                ' participants twice.
                participantList.Add(participant)
            End If
        Next
        ' The display is refreshed once, after every row has been added.
        RefreshParticipantDisplay()
        DisplayNotification("Participant data imported")
        LogActivity("Data Import", "Imported participant data")
    End Sub

    ' Generates workshop schedule report
    Private Function GenerateScheduleReport() As String
        Dim report As New System.Text.StringBuilder
        report.AppendLine("Workshop Schedule Report")
        report.AppendLine($"Generated: {Date.Now:MM/dd/yyyy HH:mm}")
        ' Entries come out in the collection's key order, which is ascending dates for a
        ' SortedList.
        For Each kvp In workshopSchedule
            report.AppendLine($" - {kvp.Key:MM/dd/yyyy}: {kvp.Value}")
        Next

        Dim res = report.ToString
        LogActivity("Schedule Report", "Generated workshop schedule report")
        Return res
    End Function

    ' Monitors workshop preparation progress
    Private Sub MonitorPreparationProgress()
        ' Monitor simulated workshop preparation progress
        If workshopSchedule.Any Then
            ' SortedList keeps keys ascending, so this is the earliest scheduled date still ahead;
            ' with none, the default date gives a negative span, which fails the test below.
            Dim nextWorkshop = workshopSchedule.Keys.FirstOrDefault(Function(d) d > Date.Now)
            Dim timeRemaining = nextWorkshop - Date.Now
            ' Hours is only the whole-hour component, so 5 h 50 min reports 5.
            If timeRemaining.TotalHours < 24 AndAlso timeRemaining.Ticks > 0 Then
                DisplayNotification($"Next workshop in {timeRemaining.Hours} hours")
                LogActivity("Progress Monitor", $"Next workshop in {timeRemaining.Hours} hours")
            End If
        End If
    End Sub

    ' Retrieves supplier contact information
    Private Function GetSupplierContact(supplierId As String) As String
        ' FirstOrDefault gives a default Supplier when no ID matches, and its missing SupplierID
        ' sends the call to the "Supplier not found" text.
        Dim supplier = materialSuppliers.FirstOrDefault(Function(s) s.SupplierID = supplierId)
        If supplier.SupplierID IsNot Nothing Then
            LogActivity("Supplier Contact", $"Retrieved contact for supplier {supplier.Name}")
            Return supplier.ContactEmail
        End If
        Return "Supplier not found"
    End Function

    ' Updates supplier details
    Private Sub UpdateSupplierContact(supplierId As String, newEmail As String)
        ' An unknown ID does nothing: there is no notification and no log entry.
        Dim index = materialSuppliers.FindIndex(Function(s) s.SupplierID = supplierId)
        If index >= 0 Then
            Dim supplier As Supplier = materialSuppliers(index)
            ' A new Supplier is built that copies every field except ContactEmail, and it is
            ' written back into the same list slot.
            materialSuppliers(index) = New Supplier With {
                .SupplierID = supplier.SupplierID,
                .Name = supplier.Name,
                .ContactEmail = newEmail,
                .MaterialsProvided = supplier.MaterialsProvided
            }
            DisplayNotification($"Updated supplier {supplierId} email to {newEmail}")
            LogActivity("Supplier Update", $"Updated supplier {supplierId} contact details")
        End If
    End Sub

    ' Estimates required materials based on participant count and templates
    Private Function EstimateMaterialNeeds() As Dictionary(Of String, Integer)
        Dim materialNeeds As New Dictionary(Of String, Integer)
        ' Estimate material requirements based on participant count and templates
        For Each template In workshopTemplates.Values
            For Each material In template.Materials
                ' The key is seeded with 0 the first time a material is seen, so that += has a
                ' value to add to.
                If Not materialNeeds.ContainsKey(material) Then materialNeeds(material) = 0
                materialNeeds(material) += participantList.Count * template.ComplexityLevel
            Next
        Next
        LogActivity("Material Needs", "Estimated material requirements")
        Return materialNeeds
    End Function

    ' Adjusts workshop duration
    Private Sub SetWorkshopDuration(hours As Double)
        ' The accepted range is above 0 and at most 4 hours. A value of 0 is rejected and 4 is
        ' accepted.
        If hours > 0 AndAlso hours <= 4 Then
            workshopDurationHours = hours
            DisplayNotification($"Workshop duration set to {hours} hours")
            LogActivity("Duration Adjusted", $"Workshop duration changed to {hours} hours")
        Else
            DisplayNotification("Invalid duration specified")
        End If
    End Sub

    ' Generates a certificate for a completed workshop participant
    Private Function GenerateCertificate(participantId As String) As String
        Dim participant = participantList.FirstOrDefault(Function(p) p.ID = participantId)
        ' The same not-found rule as GenerateInvoice applies: a record without an ID means no
        ' match, and the message text is returned in place of a certificate.
        If participant.ID Is Nothing Then Return "Participant not found"

        Dim cert As New System.Text.StringBuilder
        cert.AppendLine("Certificate of Completion")
        cert.AppendLine($"Floral Terrarium Workshop: {workshopTheme}")
        cert.AppendLine($"Awarded to: {participant.Name}")
        cert.AppendLine($"Date: {Date.Now:MM/dd/yyyy}")
        cert.AppendLine("Congratulations on creating your unique terrarium!")

        Dim certText = cert.ToString
        DisplayNotification($"Certificate generated for {participant.Name}")
        LogActivity("Certificate Generated", $"Created certificate for {participantId}")
        Return certText
    End Function

    ' Serializes workshop data to a storage format
    Private Sub ArchiveWorkshopData()
        ' Simulate serialization of workshop data
        Dim serializedData As New System.Text.StringBuilder
        serializedData.AppendLine("Workshop Archive")
        serializedData.AppendLine($"Workshop ID: {workshopID}")
        serializedData.AppendLine($"Theme: {workshopTheme}")
        serializedData.AppendLine($"Participants: {participantList.Count}")
        serializedData.AppendLine($"Schedule Count: {workshopSchedule.Count}")
        DisplayNotification("Workshop data archived")
        LogActivity("Data Archive", "Archived workshop data")
    End Sub

    ' Generates workshop performance metrics report
    Private Function GenerateWorkshopMetrics() As String
        Dim metrics As New System.Text.StringBuilder
        metrics.AppendLine("Workshop Metrics:")
        metrics.AppendLine($"Total Participants: {participantList.Count}")
        metrics.AppendLine($"Workshops Scheduled: {workshopSchedule.Count}")
        metrics.AppendLine($"Feedback Count: {feedbackRecords.Count}")
        ' The average is taken over the material cost of every template, and CalculateMaterialCost
        ' logs one entry per template along the way. Costs of 7.0 and 10.0 print as $8.50.
        ' Enumerable.Average throws InvalidOperationException when there are no templates.
        metrics.AppendLine($"Average Material Cost: ${workshopTemplates.Keys.Average(AddressOf CalculateMaterialCost):F2}")

        Dim res = metrics.ToString
        LogActivity("Metrics Generated", "Generated workshop metrics")
        Return res
    End Function

    ' Resets workshop data to initial state
    Private Sub ResetWorkshop()
        ' The data is reset first, and the display refreshes and template loading run after it, so
        ' they work from the reset state.
        ResetWorkshopData()
        RefreshParticipantDisplay()
        UpdateInventoryDisplay()
        LoadThemeSpecificTemplates()
        ConfigureWorkshopTemplates()
        DisplayNotification("Workshop reset to initial state")
        LogActivity("Workshop Reset", "Reset all workshop data")
    End Sub

    ' Searches participants based on criteria
    Private Function SearchParticipants(searchTerm As String) As List(Of Participant)
        ' The match is a case-sensitive substring test on Name or Email. An empty search term
        ' matches every participant, because every string contains the empty string.
        Dim results = participantList.Where(Function(p) p.Name.Contains(searchTerm) OrElse p.Email.Contains(searchTerm)).ToList
        LogActivity("Participant Search", $"Searched for '{searchTerm}', found {results.Count} results")
        Return results
    End Function

    ' Updates participant's theme preference
    Private Sub UpdateParticipantTheme(participantId As String, theme As String)
        Dim index = participantList.FindIndex(Function(p) p.ID = participantId)
        ' The update applies only when the participant exists and the theme is one of the
        ' available themes. Any other input does nothing and gives no notice.
        If index >= 0 AndAlso GetAvailableThemes().Contains(theme) Then
            Dim participant As Participant = participantList(index)
            ' Every field of the participant is copied except ThemePreference, and the new record
            ' replaces the old one in the same slot before the display refresh.
            participantList(index) = New Participant With {
                .ID = participant.ID,
                .Name = participant.Name,
                .Email = participant.Email,
                .RegisteredDate = participant.RegisteredDate,
                .ThemePreference = theme,
                .PaymentStatus = participant.PaymentStatus
            }
            RefreshParticipantDisplay()
            DisplayNotification($"Updated theme for participant {participantId} to {theme}")
            LogActivity("Theme Preference Update", $"Updated {participantId} theme to {theme}")
        End If
    End Sub

    ' Generates a feedback form
    Private Function GenerateFeedbackForm() As String
        Dim feedbackForm As New System.Text.StringBuilder
        feedbackForm.AppendLine("Floral Terrarium Workshop Feedback Form")
        feedbackForm.AppendLine($"Workshop ID: {workshopID}")
        feedbackForm.AppendLine($"Theme: {workshopTheme}")
        feedbackForm.AppendLine("Please rate your experience (1-5):")
        feedbackForm.AppendLine("Comments:")
        feedbackForm.AppendLine("Thank you for your feedback!")

        Dim res = feedbackForm.ToString
        LogActivity("Feedback Form", "Generated feedback form")
        Return res
    End Function

    ' Imports supplier data
    Private Sub ImportSupplierData(csvData As String)
        ' Simulate CSV import of supplier data
        Dim lines = csvData.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        ' Each line is checked on its own, so a header row can appear anywhere and is still
        ' ignored. No check for duplicate IDs is made.
        For Each line In lines
            Dim fields = line.Split(","c)
            ' The header row that ExportSupplierData writes first is no supplier.
            If fields.Length >= 3 AndAlso fields(0) <> "SupplierID" Then
                ' The fourth field is split on ";" to match ExportSupplierData. A missing fourth
                ' field gives an empty list, while an empty fourth field gives a list holding one
                ' empty string.
                Dim supplier As New Supplier With {
                    .SupplierID = fields(0),
                    .Name = fields(1),
                    .ContactEmail = fields(2),
                    .MaterialsProvided = If(fields.Length > 3, fields(3).Split(";"c).ToList, New List(Of String))
                }
                materialSuppliers.Add(supplier)
            End If
        Next
        DisplayNotification("Supplier data imported")
        LogActivity("Supplier Import", "Imported supplier data")
    End Sub

    ' Exports supplier data to a string (simulating CSV)
    Private Function ExportSupplierData() As String
        ' Simulate CSV export of supplier data
        Dim records As New System.Text.StringBuilder
        records.AppendLine("SupplierID,Name,ContactEmail,MaterialsProvided")
        For Each s In materialSuppliers
            ' Materials are joined with ";" so that the list stays in a single comma-separated
            ' column, and ImportSupplierData can split it back into a list.
            records.AppendLine($"{s.SupplierID},{s.Name},{s.ContactEmail},{String.Join(";", s.MaterialsProvided)}")
        Next
        Dim res = records.ToString
        LogActivity("Supplier Export", "Exported supplier data")
        Return res
    End Function

    ' Generates material usage report
    Private Sub GenerateMaterialUsageReport()
        Dim report As New System.Text.StringBuilder
        report.AppendLine("Material Usage Report")
        report.AppendLine($"Generated: {Date.Now:MM/dd/yyyy HH:mm}")
        ' Every material line reports the same total participant count, whichever template it
        ' belongs to.
        For Each template In workshopTemplates
            report.AppendLine($"Template: {template.Key}")
            For Each material In template.Value.Materials
                report.AppendLine($" - {material}: Used by {participantList.Count} participants")
            Next
        Next
        DisplayNotification("Material usage report generated")
        LogActivity("Usage Report", "Generated material usage report")
    End Sub

    ' Checks supplier availability
    Private Function IsMaterialAvailable(materialName As String) As Boolean
        ' A material is available when at least one supplier lists it under that exact,
        ' case-sensitive name.
        Dim available = materialSuppliers.Any(Function(s) s.MaterialsProvided.Contains(materialName))
        LogActivity("Supplier Check", $"Checked availability for {materialName}: {If(available, "Available", "Not Available")}")
        Return available
    End Function

    ' Updates material inventory threshold
    Private Sub SetInventoryThreshold(threshold As Integer)
        ' A threshold of zero or less is ignored with no notification, and the old value stays in
        ' place.
        If threshold > 0 Then
            inventoryThreshold = threshold
            DisplayNotification($"Material threshold updated to {threshold}")
            LogActivity("Threshold Update", $"Updated material threshold to {threshold}")
        End If
    End Sub

    ' Generates workshop cost breakdown
    Private Function GenerateCostBreakdown() As String
        Dim costReport As New System.Text.StringBuilder
        costReport.AppendLine("Workshop Cost Breakdown")
        costReport.AppendLine($"Workshop ID: {workshopID}")
        For Each template In workshopTemplates
            costReport.AppendLine($"Template: {template.Key}")
            ' CalculateMaterialCost writes its own log entry for each template, so one breakdown
            ' adds one entry per template plus the final one.
            costReport.AppendLine($"Material Cost: ${CalculateMaterialCost(template.Key):F2}")
            costReport.AppendLine($"Estimated Duration: {CalculateWorkshopDuration(template.Key):F2} hours")
        Next

        Dim res = costReport.ToString
        LogActivity("Cost Breakdown", "Generated workshop cost breakdown")
        Return res
    End Function

    ' Schedules material delivery
    Private Sub ScheduleMaterialDelivery()
        ' Simulate scheduling material delivery
        Dim deliveryDate = Date.Now.AddDays(supplierLeadTimeDays)
        DisplayNotification($"Material delivery scheduled for {deliveryDate:MM/dd/yyyy}")
        LogActivity("Delivery Scheduled", $"Scheduled material delivery for {deliveryDate:MM/dd/yyyy}")
    End Sub

    ' Generates participant report
    Private Function GenerateParticipantReport() As String
        Dim report As New System.Text.StringBuilder
        report.AppendLine("Participant Report")
        report.AppendLine($"Generated: {Date.Now:MM/dd/yyyy HH:mm}")
        For Each p In participantList
            report.AppendLine($" - {p.Name}: {p.ThemePreference}, Paid: {p.PaymentStatus}")
        Next

        Dim res = report.ToString
        LogActivity("Participant Report", "Generated participant report")
        Return res
    End Function

    ' Sets feedback threshold
    Private Sub SetFeedbackThreshold(threshold As Integer)
        ' As with SetInventoryThreshold, a value of zero or less is ignored with no notification.
        If threshold > 0 Then
            feedbackThreshold = threshold
            DisplayNotification($"Feedback threshold updated to {threshold}")
            LogActivity("Feedback Threshold", $"Updated feedback threshold to {threshold}")
        End If
    End Sub

    ' Retrieves template complexity level
    Private Function GetTemplateComplexity(templateName As String) As Integer
        ' Return complexity level of a template
        If workshopTemplates.ContainsKey(templateName) Then
            Dim complexity = workshopTemplates(templateName).ComplexityLevel
            LogActivity("Template Complexity", $"Retrieved complexity for {templateName}: {complexity}")
            Return complexity
        End If
        ' An unknown template returns 0, which callers cannot tell apart from a template whose
        ' ComplexityLevel is 0.
        Return 0
    End Function
End Class
