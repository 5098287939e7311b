Imports System.Configuration

Namespace POFECommon
    ''' <summary>
    ''' The program's settings (App.config: the timer intervals, the order queue length and the
    ''' reader of each station) and the lists and combo helpers the forms share.
    ''' </summary>
    Public Module Common

        Public Enum ReaderCommandMode
            Read
            Write
            ContinuousBlockRead
        End Enum

        Public Enum DataType
            DRUG
            SALESORDER
        End Enum

        Private settings As Hashtable

        Private ReadOnly Months As String() = {"January", "February", "March", "April", "May", "June", "July", _
            "August", "September", "October", "November", "December"}
        Private ReadOnly InsuranceProviders As String() = {"Aetna", "Blue Cross", "Cigna", "Humana", "Medicare", "United Health"}
        Private ReadOnly DosageForms As String() = {"Tablet", "Capsule", "Syrup", "Suspension", "Injection", "Ointment", "Drops"}
        Private ReadOnly Dispensers As String() = {"A", "B"}

        ''' <summary>Loads the settings of App.config, once at the program's start.</summary>
        Public Sub Initializer()
            settings = New Hashtable
            For Each key As String In ConfigurationManager.AppSettings.AllKeys
                settings(key) = ConfigurationManager.AppSettings(key)
            Next
        End Sub

        Private Function Setting(ByVal key As String) As String
            If settings Is Nothing Then Initializer()
            If settings(key) Is Nothing Then
                Throw New ConfigurationErrorsException("Either App.config missing or " & key & " key not found")
            End If
            Return CStr(settings(key))
        End Function

        ''' <summary>The interval of a timer in milliseconds ("T0": the order queue is filled).</summary>
        Public Function GetTimers(ByVal timerId As String) As Integer
            Return CInt(Setting(timerId))
        End Function

        Public Function GetOrderQueueLength() As Integer
            Return CInt(Setting("OrderQueueLength"))
        End Function

        ''' <summary>The reader id of a station, "R1" to "R4".</summary>
        Public Function GetReader(ByVal station As String) As String
            Return Setting(station)
        End Function

        ''' <summary>Fills the combo with the items, after the prompt when one is given, and selects the first.</summary>
        Private Sub FillCombo(ByVal combo As ComboBox, ByVal prompt As String, ByVal items As String())
            combo.Items.Clear()
            If prompt IsNot Nothing Then combo.Items.Add(prompt)
            combo.Items.AddRange(items)
            combo.SelectedIndex = 0
        End Sub

        Public Sub FillInsuranceProviderCombo(ByVal combo As ComboBox, ByVal withPrompt As Boolean)
            FillCombo(combo, If(withPrompt, "Select Insurance Provider", Nothing), InsuranceProviders)
        End Sub

        Public Sub FillMonthCombo(ByVal combo As ComboBox, ByVal withPrompt As Boolean)
            FillCombo(combo, If(withPrompt, "Month", Nothing), Months)
        End Sub

        ''' <summary>This year and the ten after it, for expiry dates.</summary>
        Public Sub FillYearCombo(ByVal combo As ComboBox, ByVal withPrompt As Boolean)
            Dim years(10) As String
            For i As Integer = 0 To 10
                years(i) = CStr(DateTime.Now.Year + i)
            Next
            FillCombo(combo, If(withPrompt, "Year", Nothing), years)
        End Sub

        Public Sub FillDrugDosageFormCombo(ByVal combo As ComboBox)
            FillCombo(combo, Nothing, DosageForms)
        End Sub

        Public Sub FillDispenserID(ByVal combo As ComboBox)
            FillCombo(combo, Nothing, Dispensers)
        End Sub

        ''' <summary>Takes a prompt such as "Month" out of the combo once the user enters it.</summary>
        Public Sub RemoveComboItem(ByVal combo As ComboBox, ByVal item As String)
            combo.Items.Remove(item)
        End Sub

        ''' <summary>The month number of a month name: "March" gives "3".</summary>
        Public Function GetMonthValue(ByVal monthName As String) As String
            Return CStr(Array.IndexOf(Months, monthName) + 1)
        End Function

        ''' <summary>The month name of a month number: "3" gives "March".</summary>
        Public Function GetMonthKey(ByVal monthValue As String) As String
            Return Months(CInt(monthValue) - 1)
        End Function
    End Module
End Namespace
