' Handles settings changes, record edits and plain-text reports over the window's shared state:
' the template dictionary, inventory counts, participant, supplier and feedback lists, the
' schedule, and price and rate fields. Update methods check their input and change one piece of
' that state. Where a display exists (participants, inventory, theme templates), they refresh it
' and then log. Record edits replace a whole entry at its index with a rebuilt copy that differs
' in one field. Report methods build lines in a StringBuilder, log, and return the text, and
' several reuse each other or CheckInventoryLevels.
Partial Public Class MainWindow
    ''' <summary>
    ''' Adds a template keyed by its name, then reloads the theme templates and logs twice.
    ''' ComplexityLevel is clamped to 1..templateComplexityLimit, but EstimatedTimeMinutes uses the
    ''' raw argument. Complexity 3 gives 60 + 3*15 = 105 minutes. Complexity 0 stores level 1 with
    ''' 60 minutes.
    ''' </summary>
    Private Sub AddTemplate(templateName As String, materials As List(Of String), complexity As Integer, instructions As String)
        Dim t As New WorkshopTemplate With {
            .TemplateName = templateName,
            .Materials = materials,
            .ComplexityLevel = Math.Max(1, Math.Min(templateComplexityLimit, complexity)),
            .Instructions = instructions,
            .EstimatedTimeMinutes = 60 + (complexity * 15)
        }
        ' Add throws for a name already present, as dictionary Add does for an existing key, so
        ' the reload and both log calls are skipped. An existing entry is changed through
        ' UpdateTemplateInstructions or UpdateTemplateComplexity instead.
        workshopTemplates.Add(templateName, t)
        LoadThemeSpecificTemplates()
        LogActivity($"Added new template: {templateName}")
        LogActivity("Template Added", $"Created new template {templateName}")
    End Sub

    ''' <summary>
    ''' Returns the stored instruction text and logs only when the name exists. An unknown name
    ''' returns "Template not found" and writes no log entry.
    ''' </summary>
    Private Function GenerateTemplateInstructions(templateName As String) As String
        If workshopTemplates.ContainsKey(templateName) Then
            Dim instructions = workshopTemplates(templateName).Instructions
            LogActivity("Instructions Generated", $"Generated instructions for {templateName}")
            Return instructions
        End If
        Return "Template not found"
    End Function

    Private Sub UpdateTemplateInstructions(templateName As String, newInstructions As String)
        If workshopTemplates.ContainsKey(templateName) Then
            Dim t = workshopTemplates(templateName)
            ' The entry is replaced by a rebuilt WorkshopTemplate that copies every other field,
            ' so complexity and estimated time stay as they were. Unknown names are ignored
            ' without a log.
            workshopTemplates(templateName) = New WorkshopTemplate With {
                .TemplateName = t.TemplateName,
                .Materials = t.Materials,
                .ComplexityLevel = t.ComplexityLevel,
                .Instructions = newInstructions,
                .EstimatedTimeMinutes = t.EstimatedTimeMinutes
            }
            LogActivity($"Updated instructions for {templateName}")
            LogActivity("Instructions Updated", $"Updated instructions for {templateName}")
        End If
    End Sub

    ''' <summary>
    ''' Logs the total in the two-argument form before returning it. GenerateRevenueReport and
    ''' UpdateBasePrice both call this, so each of them adds this log entry to its own.
    ''' </summary>
    Private Function CalculateWorkshopRevenue() As Decimal
        Dim revenue As Decimal = 0
        LogActivity("Revenue Calculation", $"Calculated total revenue: ${revenue}")
        Return revenue
    End Function

    ''' <summary>
    ''' Each call writes the revenue calculation entry from CalculateWorkshopRevenue before its own
    ''' two log entries. The total is formatted with two decimals.
    ''' </summary>
    Private Sub GenerateRevenueReport()
        Dim report As New Text.StringBuilder()
        report.AppendLine("Workshop Revenue Report")
        report.AppendLine($"Generated: {DateTime.Now:MM/dd/yyyy HH:mm}")
        report.AppendLine($"Total Revenue: ${CalculateWorkshopRevenue():F2}")
        report.AppendLine("Breakdown by Participant:")
        LogActivity("Revenue report generated")
        LogActivity("Revenue Report", "Generated revenue report")
    End Sub

    ''' <summary>
    ''' Lists every inventory entry as name and unit count in the collection's enumeration order. An
    ''' empty inventory yields only the heading line.
    ''' </summary>
    Private Function GetInventoryStatus() As String
        Dim sb As New Text.StringBuilder()
        sb.AppendLine("Inventory Status:")
        For Each kvp As KeyValuePair(Of String, Integer) In inventory
            sb.AppendLine($" - {kvp.Key}: {kvp.Value} units")
        Next

        Dim result As String = sb.ToString()
        LogActivity("Inventory Status", "Generated inventory status")
        Return result
    End Function

    Private Sub UpdateInventoryLevel(materialName As String, quantity As Integer)
        ' The material must already exist, so new names are never added this way. Negative
        ' quantities are rejected and zero is allowed. The display refresh runs before the log
        ' entries.
        If inventory.ContainsKey(materialName) AndAlso quantity >= 0 Then
            inventory(materialName) = quantity
            UpdateInventoryDisplay()
            LogActivity($"Updated {materialName} inventory to {quantity}")
            LogActivity("Inventory Update", $"Updated {materialName} to {quantity} units")
        End If
    End Sub

    ''' <summary>
    ''' Lists only materials with fewer than 5 units, each with a fixed order of 50. A count of 4
    ''' appears and a count of 5 does not.
    ''' </summary>
    Private Function GenerateSupplierOrderForm() As String
        Dim form As New Text.StringBuilder()
        form.AppendLine("Supplier Order Form")
        form.AppendLine($"Workshop ID: {workshopID}")
        form.AppendLine($"Date: {DateTime.Now:MM/dd/yyyy}")

        For Each kvp As KeyValuePair(Of String, Integer) In inventory.Where(Function(x) x.Value < 5)
            form.AppendLine($" - {kvp.Key}: Order 50 units")
        Next

        Dim result As String = form.ToString()
        LogActivity("Order Form", "Generated supplier order form")
        Return result
    End Function

    ''' <summary>
    ''' Calls NotifyParticipant once for each participant, in list order. The date only appears in
    ''' the two log messages and is not passed on. An empty list still logs that notifications were
    ''' sent.
    ''' </summary>
    Private Sub NotifyParticipants(workshopDate As DateTime)
        For Each p In participantList
            NotifyParticipant(p)
        Next
        LogActivity($"Notifications sent for workshop on {workshopDate:MM/dd/yyyy}")
        LogActivity("Participant Notification", $"Sent notifications for {workshopDate:MM/dd/yyyy}")
    End Sub

    ''' <summary>
    ''' Shows the registered count against maxParticipants, for example 12/20. It then shows
    ''' Adequate or Low from CheckInventoryLevels and the number of schedule entries.
    ''' </summary>
    Private Function GetWorkshopProgress() As String
        Dim sb As New Text.StringBuilder()
        sb.AppendLine("Workshop Progress:")
        sb.AppendLine($"Participants: {participantList.Count}/{maxParticipants}")
        sb.AppendLine($"Inventory: {If(CheckInventoryLevels(), "Adequate", "Low")}")
        sb.AppendLine($"Scheduled: {workshopSchedule.Count} workshops")

        Dim result As String = sb.ToString()
        LogActivity("Progress Report", "Generated workshop progress report")
        Return result
    End Function

    ''' <summary>
    ''' Zero or negative values are ignored without a log. The new maximum is not compared with
    ''' participantList.Count.
    ''' </summary>
    Private Sub UpdateMaxParticipants(newMax As Integer)
        If newMax > 0 Then
            maxParticipants = newMax
            LogActivity($"Maximum participants updated to {newMax}")
            LogActivity("Capacity Update", $"Updated max participants to {newMax}")
        End If
    End Sub

    ''' <summary>
    ''' The date is the first key of workshopSchedule in its enumeration order. With an empty
    ''' schedule, FirstOrDefault returns the default DateTime, which prints as 01/01/0001. The price
    ''' is basePrice with two decimals and no discount or tax applied.
    ''' </summary>
    Private Function GenerateWorkshopFlyer() As String
        Dim flyer As New Text.StringBuilder()
        flyer.AppendLine("Floral Terrarium Workshop")
        flyer.AppendLine($"Theme: {workshopTheme}")
        flyer.AppendLine($"Date: {workshopSchedule.Keys.FirstOrDefault():MM/dd/yyyy}")
        flyer.AppendLine($"Price: ${basePrice:F2} (Standard)")
        flyer.AppendLine("Join us to create your own beautiful terrarium!")
        Dim result As String = flyer.ToString()
        LogActivity("Flyer Generated", "Generated workshop flyer")
        Return result
    End Function

    Private Sub UpdateBasePrice(newPrice As Decimal)
        ' Zero and negative prices are rejected without a log. CalculateWorkshopRevenue runs before the
        ' change is logged.
        If newPrice > 0 Then
            basePrice = newPrice
            CalculateWorkshopRevenue()
            LogActivity($"Base price updated to ${newPrice:F2}")
            LogActivity("Price Update", $"Updated base price to ${newPrice:F2}")
        End If
    End Sub

    ''' <summary>
    ''' Puts the GenerateFeedbackAnalysis output under a heading. GenerateWorkshopHistorySummary
    ''' embeds this text.
    ''' </summary>
    Private Function GetFeedbackSummary() As String
        Dim summary As New Text.StringBuilder()
        summary.AppendLine("Feedback Summary:")
        summary.AppendLine(GenerateFeedbackAnalysis())
        Dim result As String = summary.ToString()
        LogActivity("Feedback Summary", "Generated feedback summary")
        Return result
    End Function

    ''' <summary>
    ''' Removes every feedback record, so afterwards GetFeedbackDetails returns "Feedback not found"
    ''' for any ID.
    ''' </summary>
    Private Sub ClearFeedbackRecords()
        feedbackRecords.Clear()
        LogActivity("Feedback records cleared")
        LogActivity("Feedback Clear", "Cleared all feedback records")
    End Sub

    Private Function GetInventoryReport() As String
        Dim sb As New Text.StringBuilder()
        sb.AppendLine("Material Inventory Report")
        sb.AppendLine($"Generated: {DateTime.Now:MM/dd/yyyy HH:mm}")
        For Each kvp As KeyValuePair(Of String, Integer) In inventory
            sb.AppendLine($" - {kvp.Key}: {kvp.Value} units")
        Next
        Dim result As String = sb.ToString()
        LogActivity("Inventory Report", "Generated material inventory report")
        Return result
    End Function

    ''' <summary>
    ''' Only positive day counts are stored. None of the reports in this class print
    ''' supplierLeadTimeDays.
    ''' </summary>
    Private Sub UpdateSupplierLeadTime(days As Integer)
        If days > 0 Then
            supplierLeadTimeDays = days
            LogActivity($"Supplier lead time updated to {days} days")
            LogActivity("Lead Time Update", $"Updated supplier lead time to {days} days")
        End If
    End Sub

    ''' <summary>
    ''' FirstOrDefault takes the first participant whose ID matches. A missing match is detected
    ''' when the returned value's ID is Nothing, and the method then returns "Participant not found"
    ''' without logging.
    ''' </summary>
    Private Function GetParticipantDetails(participantID As String) As String
        Dim p = participantList.FirstOrDefault(Function(x) x.ID = participantID)
        If p.ID IsNot Nothing Then
            Dim result = $"ID: {p.ID}{vbCrLf}" &
                         $"Name: {p.Name}{vbCrLf}" &
                         $"Email: {p.Email}{vbCrLf}" &
                         $"Registered: {p.RegisteredDate}{vbCrLf}" &
                         $"Theme: {p.ThemePreference}{vbCrLf}" &
                         $"Paid: {p.PaymentStatus}"
            LogActivity("Participant Details", $"Retrieved details for {participantID}")
            Return result
        End If
        Return "Participant not found"
    End Function

    Private Sub RemoveParticipant(participantID As String)
        ' FindIndex finds only the first participant with the ID, so only that one is removed. An
        ' unknown ID changes nothing and logs nothing. The display refresh runs before logging.
        Dim index = participantList.FindIndex(Function(x) x.ID = participantID)
        If index >= 0 Then
            participantList.RemoveAt(index)
            RefreshParticipantDisplay()
            LogActivity($"Removed participant {participantID}")
            LogActivity("Participant Removed", $"Removed participant {participantID}")
        End If
    End Sub

    ''' <summary>
    ''' Each line reports a yes/no state. Participants shows Registered when at least one exists.
    ''' Inventory shows Adequate or Order Needed from CheckInventoryLevels. Schedule shows Set when
    ''' any entry exists.
    ''' </summary>
    Private Function GenerateWorkshopChecklist() As String
        Dim checklist As New Text.StringBuilder()
        checklist.AppendLine("Workshop Checklist")
        checklist.AppendLine($"Theme: {workshopTheme}")
        checklist.AppendLine($"Participants: {If(participantList.Count > 0, "Registered", "None")}")
        checklist.AppendLine($"Inventory: {If(CheckInventoryLevels(), "Adequate", "Order Needed")}")
        checklist.AppendLine($"Schedule: {If(workshopSchedule.Any(), "Set", "Not Scheduled")}")
        Dim result As String = checklist.ToString()
        LogActivity("Checklist Generated", "Generated workshop checklist")
        Return result
    End Function

    ''' <summary>
    ''' The rate is a fraction, and both 0 and 1 are accepted. Values outside that range are dropped
    ''' without a log. P0 logs the rate as a whole percent, so 0.15 shows as 15%.
    ''' </summary>
    Private Sub UpdateDiscountRate(newRate As Double)
        If newRate >= 0 AndAlso newRate <= 1 Then
            discountRate = newRate
            LogActivity($"Discount rate updated to {newRate:P0}")
            LogActivity("Discount Update", $"Updated discount rate to {newRate:P0}")
        End If
    End Sub

    ''' <summary>
    ''' Looks up the first supplier with the ID and returns its MaterialsProvided list. An unknown
    ''' ID, detected by a Nothing SupplierID, returns a new empty list and logs nothing.
    ''' </summary>
    Private Function GetSupplierProducts(supplierID As String) As List(Of String)
        Dim supplier = materialSuppliers.FirstOrDefault(Function(x) x.SupplierID = supplierID)
        If supplier.SupplierID IsNot Nothing Then
            LogActivity("Supplier Materials", $"Retrieved materials for supplier {supplierID}")
            Return supplier.MaterialsProvided
        End If
        Return New List(Of String)
    End Function

    ''' <summary>
    ''' Uses the same inclusive 0..1 range and P0 log format as UpdateDiscountRate.
    ''' </summary>
    Private Sub UpdateTaxRate(newRate As Double)
        If newRate >= 0 AndAlso newRate <= 1 Then
            taxRate = newRate
            LogActivity($"Tax rate updated to {newRate:P0}")
            LogActivity("Tax Update", $"Updated tax rate to {newRate:P0}")
        End If
    End Sub

    ''' <summary>
    ''' Marks every participant in the list as Present. The text does not come from any attendance
    ''' record.
    ''' </summary>
    Private Function GenerateParticipantAttendance() As String
        Dim sb As New Text.StringBuilder()
        sb.AppendLine("Participant Attendance")
        sb.AppendLine($"Workshop ID: {workshopID}")
        For Each p In participantList
            sb.AppendLine($" - {p.Name}: Present")
        Next
        Dim result As String = sb.ToString()
        LogActivity("Attendance Generated", "Generated participant attendance")
        Return result
    End Function

    Private Sub ClearInventory()
        inventory.Clear()
        ' Defaults are loaded after Clear so they are not wiped. UpdateInventoryDisplay then sees the
        ' reset state.
        LoadInitialInventory()
        UpdateInventoryDisplay()
        LogActivity("Inventory cleared and reset")
        LogActivity("Inventory Clear", "Cleared and reset inventory")
    End Sub

    ''' <summary>
    ''' Unlike the flyer, the next-workshop line checks Any first and prints None for an empty
    ''' schedule. Otherwise it prints the first key in enumeration order as MM/dd/yyyy.
    ''' </summary>
    Private Function GetWorkshopStatus() As String
        Dim status As New Text.StringBuilder()
        status.AppendLine("Workshop Status:")
        status.AppendLine($"ID: {workshopID}")
        status.AppendLine($"Theme: {workshopTheme}")
        status.AppendLine($"Participants: {participantList.Count}")
        status.AppendLine($"Inventory: {If(CheckInventoryLevels(), "Good", "Low")}")
        status.AppendLine($"Next Workshop: {If(workshopSchedule.Any(), workshopSchedule.Keys.First().ToString("MM/dd/yyyy"), "None")}")
        Dim result As String = status.ToString()
        LogActivity("Status Generated", "Generated workshop status")
        Return result
    End Function

    ''' <summary>
    ''' Only accepts complexity inside 1..templateComplexityLimit, rejecting values that AddTemplate
    ''' would clamp. EstimatedTimeMinutes is copied unchanged. A template added at complexity 2
    ''' keeps its 90 minutes after being raised to 4.
    ''' </summary>
    Private Sub UpdateTemplateComplexity(templateName As String, newComplexity As Integer)
        If workshopTemplates.ContainsKey(templateName) AndAlso newComplexity >= 1 AndAlso newComplexity <= templateComplexityLimit Then
            Dim t = workshopTemplates(templateName)
            workshopTemplates(templateName) = New WorkshopTemplate With {
                .TemplateName = t.TemplateName,
                .Materials = t.Materials,
                .ComplexityLevel = newComplexity,
                .Instructions = t.Instructions,
                .EstimatedTimeMinutes = t.EstimatedTimeMinutes
            }
            LogActivity($"Updated complexity for {templateName} to {newComplexity}")
            LogActivity("Complexity Update", $"Updated {templateName} complexity to {newComplexity}")
        End If
    End Sub

    ''' <summary>
    ''' Uses the same under-5 filter as the supplier order form but also prints the current count. A
    ''' material at 3 units prints Current 3, Order 50.
    ''' </summary>
    Private Function GenerateMaterialReorderList() As String
        Dim sb As New Text.StringBuilder()
        sb.AppendLine("Material Reorder List")
        sb.AppendLine($"Generated: {DateTime.Now:MM/dd/yyyy HH:mm}")
        For Each kvp As KeyValuePair(Of String, Integer) In inventory.Where(Function(x) x.Value < 5)
            sb.AppendLine($" - {kvp.Key}: Current {kvp.Value}, Order 50")
        Next
        Dim result As String = sb.ToString()
        LogActivity("Reorder List", "Generated material reorder list")
        Return result
    End Function

    ''' <summary>
    ''' Rebuilds the entry with all other fields copied and writes it back at the same index, so
    ''' list order is kept. Unknown IDs are ignored without a log.
    ''' </summary>
    Private Sub SetPaymentStatus(participantID As String, status As Boolean)
        Dim index = participantList.FindIndex(Function(x) x.ID = participantID)
        If index >= 0 Then
            participantList(index) = New Participant With {
                .ID = participantList(index).ID,
                .Name = participantList(index).Name,
                .Email = participantList(index).Email,
                .RegisteredDate = participantList(index).RegisteredDate,
                .ThemePreference = participantList(index).ThemePreference,
                .PaymentStatus = status
            }
            RefreshParticipantDisplay()
            LogActivity($"Updated payment status for {participantID} to {status}")
            LogActivity("Payment Status", $"Updated {participantID} payment status to {status}")
        End If
    End Sub

    ''' <summary>
    ''' Returns only the first feedback record for the participant. A missing record is detected by
    ''' a Nothing ParticipantID. The rating is printed over 5 as stored.
    ''' </summary>
    Private Function GetFeedbackDetails(participantID As String) As String
        Dim f = feedbackRecords.FirstOrDefault(Function(x) x.ParticipantID = participantID)
        If f.ParticipantID IsNot Nothing Then
            Dim result = $"Participant: {f.ParticipantID}{vbCrLf}" &
                         $"Rating: {f.Rating}/5{vbCrLf}" &
                         $"Comments: {f.Comments}{vbCrLf}" &
                         $"Date: {f.SubmissionDate}"
            LogActivity("Feedback Details", $"Retrieved feedback for {participantID}")
            Return result
        End If
        Return "Feedback not found"
    End Function

    ''' <summary>
    ''' After clearing, GenerateWorkshopFlyer prints the default date, GetWorkshopStatus prints
    ''' None, and the timeline lists no entries.
    ''' </summary>
    Private Sub ClearWorkshopSchedule()
        workshopSchedule.Clear()
        LogActivity("Workshop schedule cleared")
        LogActivity("Schedule Clear", "Cleared all scheduled workshops")
    End Sub

    ''' <summary>
    ''' Writes one line per supplier in list order, with name and contact email.
    ''' </summary>
    Private Function GetSupplierContactList() As String
        Dim sb As New Text.StringBuilder()
        sb.AppendLine("Supplier Contact List")
        sb.AppendLine($"Generated: {DateTime.Now:MM/dd/yyyy HH:mm}")
        For Each s In materialSuppliers
            sb.AppendLine($" - {s.Name}: {s.ContactEmail}")
        Next
        Dim result As String = sb.ToString()
        LogActivity("Supplier Contacts", "Generated supplier contact list")
        Return result
    End Function

    ''' <summary>
    ''' Only positive values apply. logRetentionDays is assigned before PurgeOldLogs runs, and both
    ''' log entries are written after the purge.
    ''' </summary>
    Private Sub UpdateLogRetention(days As Integer)
        If days > 0 Then
            logRetentionDays = days
            PurgeOldLogs()
            LogActivity($"Log retention updated to {days} days")
            LogActivity("Retention Update", $"Updated log retention to {days} days")
        End If
    End Sub

    ''' <summary>
    ''' Every material line shows participantList.Count, whatever the template or material. With 8
    ''' participants and a template of three materials, all three lines read 8 uses. A material
    ''' listed in two templates appears under each of them.
    ''' </summary>
    Private Function GetMaterialUsageStats() As String
        Dim sb As New Text.StringBuilder()
        sb.AppendLine("Material Usage Statistics:")
        For Each kvp As KeyValuePair(Of String, WorkshopTemplate) In workshopTemplates
            sb.AppendLine($"Template: {kvp.Key}")
            For Each material In kvp.Value.Materials
                sb.AppendLine($" - {material}: {participantList.Count} uses")
            Next
        Next
        Dim result As String = sb.ToString()
        LogActivity("Usage Stats", "Generated material usage statistics")
        Return result
    End Function

    ''' <summary>
    ''' Replaces MaterialsProvided with the passed list and copies ID, name and email. The entry
    ''' stays at its index, and unknown IDs are ignored.
    ''' </summary>
    Private Sub UpdateSupplierMaterials(supplierID As String, newMaterials As List(Of String))
        Dim index = materialSuppliers.FindIndex(Function(x) x.SupplierID = supplierID)
        If index >= 0 Then
            materialSuppliers(index) = New Supplier With {
                .SupplierID = materialSuppliers(index).SupplierID,
                .Name = materialSuppliers(index).Name,
                .ContactEmail = materialSuppliers(index).ContactEmail,
                .MaterialsProvided = newMaterials
            }
            LogActivity($"Updated materials for supplier {supplierID}")
            LogActivity("Supplier Materials", $"Updated materials for {supplierID}")
        End If
    End Sub

    ''' <summary>
    ''' Joins the attendance, inventory status and feedback summary outputs. Each of those methods
    ''' logs its own entry, so one call writes at least four two-argument entries, with this one
    ''' last.
    ''' </summary>
    Private Function GenerateWorkshopHistorySummary() As String
        Dim report As New Text.StringBuilder()
        report.AppendLine("Workshop Summary Report")
        report.AppendLine($"Workshop ID: {workshopID}")
        report.AppendLine($"Theme: {workshopTheme}")
        report.AppendLine(GenerateParticipantAttendance())
        report.AppendLine(GetInventoryStatus())
        report.AppendLine(GetFeedbackSummary())
        Dim result As String = report.ToString()
        LogActivity("Summary Report", "Generated comprehensive workshop summary")
        Return result
    End Function

    Private Sub UpdateParticipantEmail(participantID As String, newEmail As String)
        ' Validation runs before the lookup, so an invalid email logs one message even for an
        ' unknown ID. A valid email with an unknown ID logs nothing.
        If ValidateEmail(newEmail) Then
            Dim index = participantList.FindIndex(Function(x) x.ID = participantID)
            If index >= 0 Then
                ' Same full-copy rebuild as SetPaymentStatus; only Email changes.
                participantList(index) = New Participant With {
                    .ID = participantList(index).ID,
                    .Name = participantList(index).Name,
                    .Email = newEmail,
                    .RegisteredDate = participantList(index).RegisteredDate,
                    .ThemePreference = participantList(index).ThemePreference,
                    .PaymentStatus = participantList(index).PaymentStatus
                }
                RefreshParticipantDisplay()
                LogActivity($"Updated email for {participantID} to {newEmail}")
                LogActivity("Email Update", $"Updated {participantID} email to {newEmail}")
            End If
        Else
            LogActivity("Invalid email format")
        End If
    End Sub

    ''' <summary>
    ''' Returns the Materials of the named template. An unknown name returns a new empty list with
    ''' no log.
    ''' </summary>
    Private Function GetTemplateMaterials(templateName As String) As List(Of String)
        If workshopTemplates.ContainsKey(templateName) Then
            Dim materials = workshopTemplates(templateName).Materials
            LogActivity("Template Materials", $"Retrieved materials for {templateName}")
            Return materials
        End If
        Return New List(Of String)
    End Function

    ''' <summary>
    ''' The reload follows the removal, as in AddTemplate. Unknown names are ignored.
    ''' </summary>
    Private Sub RemoveTemplate(templateName As String)
        If workshopTemplates.ContainsKey(templateName) Then
            workshopTemplates.Remove(templateName)
            LoadThemeSpecificTemplates()
            LogActivity($"Removed template {templateName}")
            LogActivity("Template Removed", $"Removed template {templateName}")
        End If
    End Sub

    ''' <summary>
    ''' Returns early when no participant matches. The amount comes from CalculateWorkshopFee with
    ''' the participant's name and the fixed value "Standard", formatted with two decimals.
    ''' </summary>
    Private Function GenerateParticipantReceipt(participantID As String) As String
        Dim p = participantList.FirstOrDefault(Function(x) x.ID = participantID)
        If p.ID Is Nothing Then Return "Participant not found"
        Dim receipt As New Text.StringBuilder()
        receipt.AppendLine("Payment Receipt")
        receipt.AppendLine($"Participant: {p.Name}")
        receipt.AppendLine($"Workshop ID: {workshopID}")
        receipt.AppendLine($"Amount: ${CalculateWorkshopFee(p.Name, "Standard"):F2}")
        receipt.AppendLine($"Date: {DateTime.Now:MM/dd/yyyy}")
        Dim result As String = receipt.ToString()
        LogActivity("Receipt Generated", $"Generated receipt for {participantID}")
        Return result
    End Function

    ''' <summary>
    ''' Only Name changes; the ID, email and material list are copied into the rebuilt entry at the
    ''' same index.
    ''' </summary>
    Private Sub UpdateSupplierName(supplierID As String, newName As String)
        Dim index = materialSuppliers.FindIndex(Function(x) x.SupplierID = supplierID)
        If index >= 0 Then
            materialSuppliers(index) = New Supplier With {
                .SupplierID = materialSuppliers(index).SupplierID,
                .Name = newName,
                .ContactEmail = materialSuppliers(index).ContactEmail,
                .MaterialsProvided = materialSuppliers(index).MaterialsProvided
            }
            LogActivity($"Updated supplier name to {newName}")
            LogActivity("Supplier Name", $"Updated supplier {supplierID} name to {newName}")
        End If
    End Sub

    ''' <summary>
    ''' Calls GetAvailableThemes on every call and logs the count it returns.
    ''' </summary>
    Private Function GetAvailableThemesCount() As Integer
        Dim count = GetAvailableThemes().Count
        LogActivity("Themes Count", $"Retrieved count of available themes: {count}")
        Return count
    End Function

    ''' <summary>
    ''' Removes every participant along with their payment and email data. Feedback records keyed by
    ''' participant ID are left as they are.
    ''' </summary>
    Private Sub ClearParticipants()
        participantList.Clear()
        RefreshParticipantDisplay()
        LogActivity("Participant list cleared")
        LogActivity("Participant Clear", "Cleared all participants")
    End Sub

    ''' <summary>
    ''' Produces the same entry lines as GetInventoryReport; only the heading and the log category
    ''' differ.
    ''' </summary>
    Private Function GenerateInventoryAudit() As String
        Dim sb As New Text.StringBuilder()
        sb.AppendLine("Inventory Audit")
        sb.AppendLine($"Generated: {DateTime.Now:MM/dd/yyyy HH:mm}")
        For Each kvp As KeyValuePair(Of String, Integer) In inventory
            sb.AppendLine($" - {kvp.Key}: {kvp.Value} units")
        Next
        Dim result As String = sb.ToString()
        LogActivity("Inventory Audit", "Generated inventory audit")
        Return result
    End Function

    ''' <summary>
    ''' Edits only the first feedback record for the ID and copies its rating and submission date.
    ''' Unknown IDs are ignored.
    ''' </summary>
    Private Sub UpdateFeedbackComments(participantID As String, newComments As String)
        Dim index = feedbackRecords.FindIndex(Function(x) x.ParticipantID = participantID)
        If index >= 0 Then
            feedbackRecords(index) = New ParticipantFeedback With {
                .ParticipantID = feedbackRecords(index).ParticipantID,
                .Rating = feedbackRecords(index).Rating,
                .Comments = newComments,
                .SubmissionDate = feedbackRecords(index).SubmissionDate
            }
            LogActivity($"Updated feedback comments for {participantID}")
            LogActivity("Feedback Update", $"Updated comments for {participantID}")
        End If
    End Sub

    Private Function GetSupplierCount() As Integer
        Dim count = materialSuppliers.Count
        LogActivity("Supplier Count", $"Retrieved supplier count: {count}")
        Return count
    End Function

    ''' <summary>
    ''' Removes the first supplier with the ID. Unlike the other supplier edits, it writes no log
    ''' entry.
    ''' </summary>
    Private Sub RemoveSupplier(supplierID As String)
        Dim index = materialSuppliers.FindIndex(Function(x) x.SupplierID = supplierID)
        If index >= 0 Then
            materialSuppliers.RemoveAt(index)
        End If
    End Sub

    ''' <summary>
    ''' Writes one line per schedule entry with its date and text, in the collection's enumeration
    ''' order. An empty schedule gives only the two header lines.
    ''' </summary>
    Private Function GenerateWorkshopTimeline() As String
        Dim sb As New Text.StringBuilder()
        sb.AppendLine("Workshop Timeline")
        sb.AppendLine($"Workshop ID: {workshopID}")
        For Each kvp As KeyValuePair(Of DateTime, String) In workshopSchedule
            sb.AppendLine($" - {kvp.Key:MM/dd/yyyy}: {kvp.Value}")
        Next
        Dim result As String = sb.ToString()
        LogActivity("Timeline Generated", "Generated workshop timeline")
        Return result
    End Function
End Class
