Partial Public Class Mz3w7R5D
    Friend Structure WorkshopTemplate
        Public TemplateName As String
        ''' <summary>
        ''' Copying this structure copies only the list reference, so all copies share one list. It
        ''' stays Nothing until a list is assigned.
        ''' </summary>
        Public Materials As List(Of String)
        Public ComplexityLevel As Integer
        Public Instructions As String
        Public EstimatedTimeMinutes As Integer
        Public IsCustomTemplate As Boolean
        ''' <summary>
        ''' Cost of each material per participant. Nothing until assigned.
        ''' </summary>
        Public MaterialCosts As Dictionary(Of String, Decimal)
        Public ReadOnly Property MaterialNeeds As List(Of String)
            Get
                Return Materials
            End Get
        End Property
        ''' <summary>
        ''' What one participant's materials cost; 0 while no costs are recorded.
        ''' </summary>
        Public Function CalculateBaseCost() As Decimal
            Return If(MaterialCosts Is Nothing, 0D, MaterialCosts.Values.Sum())
        End Function
    End Structure

    Public Structure Supplier
        Public SupplierID As String
        Public Name As String
        Public ContactEmail As String
        ''' <summary>
        ''' Copies share this list too, and it is Nothing until assigned.
        ''' </summary>
        Public MaterialsProvided As List(Of String)
        Public Rating As Double
        Public LastDelivery As Date
        Public ReadOnly Property MaterialInfo As List(Of String)
            Get
                Return MaterialsProvided
            End Get
        End Property
    End Structure

    Friend Structure SessionLog
        Public SessionDate As Date
        Public Activity As String
        Public Details As String
        Public UserID As String
    End Structure

    Friend Structure Participant
        Public ID As String
        Public Name As String
        Public Email As String
        Public RegisteredDate As Date
        Public ThemePreference As String
        ''' <summary>
        ''' A default-initialized participant reads as False here.
        ''' </summary>
        Public PaymentStatus As Boolean
        Public Experience As Integer
    End Structure

    Friend Structure ParticipantFeedback
        Public ParticipantID As String
        Public Rating As Integer
        Public Comments As String
        Public SubmissionDate As Date
        Public ID As Integer
        Public Description As String
        Public Priority As Integer
    End Structure
End Class
