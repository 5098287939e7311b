''' <summary>
''' Strongly typed Crystal Reports document tied to the "ASNReport.rpt" definition. The report
''' engine finds the definition through ResourceName. The Section properties return the definition's
''' first seven sections by position, so code can adjust their layout or visibility at run time.
''' </summary>
Public Class ASNReport
    Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

    ''' <summary>
    ''' The setter discards its value, so this class always loads the same definition; to point it
    ''' at another file, change the returned string.
    ''' </summary>
    Public Overrides Property ResourceName() As String
        Get
            Return "ASNReport.rpt"
        End Get
        Set(ByVal value As String)
            ' Do nothing
        End Set
    End Property

''' <summary>
''' Each Section property is hidden from the property grid and left out of designer serialization.
''' It indexes ReportDefinition.Sections directly, so a definition with fewer sections fails only
''' when that property is read.
''' </summary>
<System.ComponentModel.BrowsableAttribute(False), _
 System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
Public ReadOnly Property Section1() As CrystalDecisions.CrystalReports.Engine.Section
	Get
		Return Me.ReportDefinition.Sections(0)
	End Get
End Property

<System.ComponentModel.BrowsableAttribute(False), _
 System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
Public ReadOnly Property Section2() As CrystalDecisions.CrystalReports.Engine.Section
	Get
		Return Me.ReportDefinition.Sections(1)
	End Get
End Property

<System.ComponentModel.BrowsableAttribute(False), _
 System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
Public ReadOnly Property Section6() As CrystalDecisions.CrystalReports.Engine.Section
	Get
		' Names stop matching positions here: Section6 is index 2, Section3 is index 3, Section7
		' is index 4, Section4 is index 5 and Section5 is index 6, so choose a section by its
		' index rather than the digit in its name.
		Return Me.ReportDefinition.Sections(2)
	End Get
End Property

<System.ComponentModel.BrowsableAttribute(False), _
 System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
Public ReadOnly Property Section3() As CrystalDecisions.CrystalReports.Engine.Section
	Get
		Return Me.ReportDefinition.Sections(3)
	End Get
End Property

<System.ComponentModel.BrowsableAttribute(False), _
 System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
Public ReadOnly Property Section7() As CrystalDecisions.CrystalReports.Engine.Section
	Get
		Return Me.ReportDefinition.Sections(4)
	End Get
End Property

<System.ComponentModel.BrowsableAttribute(False), _
 System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
Public ReadOnly Property Section4() As CrystalDecisions.CrystalReports.Engine.Section
	Get
		Return Me.ReportDefinition.Sections(5)
	End Get
End Property

<System.ComponentModel.BrowsableAttribute(False), _
 System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
Public ReadOnly Property Section5() As CrystalDecisions.CrystalReports.Engine.Section
	Get
		Return Me.ReportDefinition.Sections(6)
	End Get
End Property


End Class
