' Stand-in for InTheHand.PocketOutlook, the layer over Pocket Outlook's store on the Pocket PC.
' It keeps the store in memory. The public properties of Contact, Appointment and Task stand in
' the order of fldCont, fldApp and fldTask, since the library reaches them by position.
Namespace InTheHand.PocketOutlook
    Public Enum ItemType
        olAppointment = 1
        olContact = 2
        olTask = 3
    End Enum

    Public Enum RecurrenceType
        uDAILY = 0
        uWEEKLY = 1
        uMONTHLY = 2
        uMONTHLY_NTH = 3
        uYEARLY = 5
        uYEARLY_NTH = 6
    End Enum

    <Flags()> _
    Public Enum DaysOfWeek
        Sunday = 1
        Monday = 2
        Tuesday = 4
        Wednesday = 8
        Thursday = 16
        Friday = 32
        Saturday = 64
    End Enum

    Public Class OutlookApplication
        Implements IDisposable
        ''' <summary>Copies of the saved items, in the order they were first saved.</summary>
        Friend Saved As New List(Of PimItem)
        Friend LastOid As Integer

        Public Function CreateContact() As Contact
            Return New Contact(Me)
        End Function

        Public Function CreateAppointment() As Appointment
            Return New Appointment(Me)
        End Function

        Public Function CreateTask() As Task
            Return New Task(Me)
        End Function

        ''' <summary>Gives a copy of the saved item, as the store hands out a new object each time.</summary>
        Public Function GetItemFromOid(ByVal oid As Integer, ByVal type As ItemType) As PimItem
            For Each item As PimItem In Saved
                If item.Id = oid AndAlso item.Kind = type Then Return item.Copy()
            Next
            Throw New ArgumentException("No item of the kind " & type.ToString() & " has the Oid " & oid)
        End Function

        Public ReadOnly Property Contacts() As Folder
            Get
                Return New Folder(Me, ItemType.olContact)
            End Get
        End Property

        Public ReadOnly Property Calendar() As Folder
            Get
                Return New Folder(Me, ItemType.olAppointment)
            End Get
        End Property

        Public ReadOnly Property Tasks() As Folder
            Get
                Return New Folder(Me, ItemType.olTask)
            End Get
        End Property

        ''' <summary>Ends the session: the items kept in memory are let go, and it can be used no more.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Saved = Nothing
        End Sub
    End Class

    Public Class Folder
        Private ReadOnly App As OutlookApplication
        Private ReadOnly Kind As ItemType

        Friend Sub New(ByVal app As OutlookApplication, ByVal kind As ItemType)
            Me.App = app
            Me.Kind = kind
        End Sub

        Public ReadOnly Property Items() As OutlookItemCollection
            Get
                Dim found As New OutlookItemCollection
                For Each item As PimItem In App.Saved
                    If item.Kind = Kind Then found.List.Add(item.Copy())
                Next
                Return found
            End Get
        End Property
    End Class

    Public Class OutlookItemCollection
        Implements IEnumerable
        Friend ReadOnly List As New List(Of PimItem)

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' What the three kinds of item share. It has no public property, so that the properties of
    ''' each kind keep their order.
    ''' </summary>
    Public MustInherit Class PimItem
        Friend ReadOnly App As OutlookApplication
        Friend ReadOnly Kind As ItemType
        Friend Id As Integer

        Friend Sub New(ByVal app As OutlookApplication, ByVal kind As ItemType)
            Me.App = app
            Me.Kind = kind
        End Sub

        Friend Overridable Function Copy() As PimItem
            Return CType(MemberwiseClone(), PimItem)
        End Function

        ''' <summary>Stores the item, and gives it a new Oid the first time.</summary>
        Public Sub Save()
            If Id = 0 Then
                App.LastOid += 1
                Id = App.LastOid
                App.Saved.Add(Copy())
            Else
                App.Saved(App.Saved.FindIndex(Function(item) item.Id = Id)) = Copy()
            End If
        End Sub

        Public Sub Delete()
            App.Saved.RemoveAll(Function(item) item.Id = Id)
        End Sub
    End Class

    Public Class Contact
        Inherits PimItem

        Friend Sub New(ByVal app As OutlookApplication)
            MyBase.New(app, ItemType.olContact)
        End Sub

        Public ReadOnly Property Oid() As Integer
            Get
                Return Id
            End Get
        End Property
        Public Property FileAs As String = ""
        Public Property Title As String = ""
        Public Property FirstName As String = ""
        Public Property MiddleName As String = ""
        Public Property LastName As String = ""
        Public Property Suffix As String = ""
        Public Property JobTitle As String = ""
        Public Property Department As String = ""
        Public Property CompanyName As String = ""
        Public Property BusinessTelephoneNumber As String = ""
        Public Property BusinessFaxNumber As String = ""
        Public Property BusinessAddressStreet As String = ""
        Public Property BusinessAddressCity As String = ""
        Public Property BusinessAddressState As String = ""
        Public Property BusinessAddressPostalCode As String = ""
        Public Property BusinessAddressCountry As String = ""
        Public Property Email1Address As String = ""
        Public Property MobileTelephoneNumber As String = ""
        Public Property WebPage As String = ""
        Public Property OfficeLocation As String = ""
        Public Property HomeTelephoneNumber As String = ""
        Public Property HomeAddressStreet As String = ""
        Public Property HomeAddressCity As String = ""
        Public Property HomeAddressState As String = ""
        Public Property HomeAddressPostalCode As String = ""
        Public Property HomeAddressCountry As String = ""
        Public Property Categories As String = ""
        Public Property OtherAddressStreet As String = ""
        Public Property OtherAddressCity As String = ""
        Public Property OtherAddressState As String = ""
        Public Property OtherAddressPostalCode As String = ""
        Public Property OtherAddressCountry As String = ""
        Public Property PagerNumber As String = ""
        Public Property CarTelephoneNumber As String = ""
        Public Property HomeFaxNumber As String = ""
        Public Property Business2TelephoneNumber As String = ""
        Public Property Home2TelephoneNumber As String = ""
        Public Property RadioTelephoneNumber As String = ""
        Public Property Email2Address As String = ""
        Public Property Email3Address As String = ""
        Public Property AssistantName As String = ""
        Public Property AssistantTelephoneNumber As String = ""
        Public Property Birthday As Date
        Public Property Anniversary As Date
        Public Property Spouse As String = ""
        Public Property Children As String = ""
        Public Property Body As String = ""
        Public Property BodyInk As Byte() = New Byte() {}
        Public Property YomiFirstName As String = ""
        Public Property YomiLastName As String = ""
        Public Property YomiCompanyName As String = ""
        Public ReadOnly Property Application() As OutlookApplication
            Get
                Return App
            End Get
        End Property
    End Class

    Public Class Appointment
        Inherits PimItem

        Friend Sub New(ByVal app As OutlookApplication)
            MyBase.New(app, ItemType.olAppointment)
        End Sub

        Friend Overrides Function Copy() As PimItem
            Dim item As Appointment = MyBase.Copy()
            item._RecurrencePattern = _RecurrencePattern.Copy()
            item._Recipients = _Recipients.Copy()
            Return item
        End Function

        Public ReadOnly Property Oid() As Integer
            Get
                Return Id
            End Get
        End Property
        Public Property Subject As String = ""
        Public Property Location As String = ""
        Public Property Start As Date
        Public ReadOnly Property Duration() As TimeSpan
            Get
                Return [End] - Start
            End Get
        End Property
        Public Property [End] As Date
        Public Property AllDayEvent As Boolean
        Public ReadOnly Property IsRecurring() As Boolean
            Get
                Return _RecurrencePattern.HasType
            End Get
        End Property
        Public ReadOnly Property RecurrencePattern As New RecurrencePattern
        Public Property ReminderSet As Boolean
        Public Property ReminderSoundFile As String = ""
        Public Property ReminderOptions As Integer
        Public Property ReminderMinutesBeforeStart As TimeSpan
        Public Property Categories As String = ""
        ''' <summary>1 while the appointment has recipients, else 0.</summary>
        Public ReadOnly Property MeetingStatus() As Integer
            Get
                Return If(_Recipients.List.Count > 0, 1, 0)
            End Get
        End Property
        Public ReadOnly Property Recipients As New RecipientCollection
        Public Property BusyStatus As Integer
        Public Property Sensitivity As Integer
        Public Property Body As String = ""
        Public Property BodyInk As Byte() = New Byte() {}
        Public ReadOnly Property Application() As OutlookApplication
            Get
                Return App
            End Get
        End Property
    End Class

    Public Class Task
        Inherits PimItem

        Friend Sub New(ByVal app As OutlookApplication)
            MyBase.New(app, ItemType.olTask)
        End Sub

        Friend Overrides Function Copy() As PimItem
            Dim item As Task = MyBase.Copy()
            item._RecurrencePattern = _RecurrencePattern.Copy()
            Return item
        End Function

        Public ReadOnly Property Oid() As Integer
            Get
                Return Id
            End Get
        End Property
        Public Property Subject As String = ""
        Public Property Importance As Integer
        Public Property Complete As Boolean
        Public Property DateComplete As Date
        Public Property StartDate As Date
        Public Property DueDate As Date
        Public ReadOnly Property IsRecurring() As Boolean
            Get
                Return _RecurrencePattern.HasType
            End Get
        End Property
        Public ReadOnly Property RecurrencePattern As New RecurrencePattern
        Public Property ReminderSet As Boolean
        Public Property ReminderSoundFile As String = ""
        Public Property ReminderOptions As Integer
        Public Property ReminderTime As Date
        Public Property Categories As String = ""
        Public Property Sensitivity As Integer
        Public Property TeamTask As Boolean
        Public Property Body As String = ""
        Public Property BodyInk As Byte() = New Byte() {}
        Public ReadOnly Property Application() As OutlookApplication
            Get
                Return App
            End Get
        End Property
    End Class

    ''' <summary>Keeps what is set on it. It has a type once RecurrenceType has been set.</summary>
    Public Class RecurrencePattern
        Private _RecurrenceType As RecurrenceType
        Friend HasType As Boolean

        Friend Function Copy() As RecurrencePattern
            Return CType(MemberwiseClone(), RecurrencePattern)
        End Function

        Public Property RecurrenceType() As RecurrenceType
            Get
                Return _RecurrenceType
            End Get
            Set(ByVal value As RecurrenceType)
                _RecurrenceType = value
                HasType = True
            End Set
        End Property
        Public Property PatternStartDate As Date
        Public Property PatternEndDate As Date
        Public Property NoEndDate As Boolean
        Public Property Occurrences As Integer
        Public Property StartTime As Date
        Public Property EndTime As Date
        Public Property Interval As Integer
        Public Property DayOfWeekMask As DaysOfWeek
        Public Property DayOfMonth As Integer
        Public Property Instance As Integer
        Public Property MonthOfYear As Integer
    End Class

    Public Class RecipientCollection
        Implements IEnumerable
        Friend ReadOnly List As New List(Of Recipient)

        Friend Function Copy() As RecipientCollection
            Dim recipients As New RecipientCollection
            For Each recipient As Recipient In List
                recipients.Add(recipient.Name).Address = recipient.Address
            Next
            Return recipients
        End Function

        Public Function Add(ByVal name As String) As Recipient
            Dim recipient As New Recipient With {.Name = name}
            List.Add(recipient)
            Return recipient
        End Function

        Public Sub Clear()
            List.Clear()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    Public Class Recipient
        Public Property Name As String = ""
        Public Property Address As String = ""
    End Class
End Namespace
