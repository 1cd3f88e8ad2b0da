' Stand-in for DataDynamics ActiveReports, only the members MT0322 calls (a plain report walker, no renderer).
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data
Imports System.Data.OracleClient

Namespace Global.DataDynamics.ActiveReports
    Public Enum GroupKeepTogether
        All
    End Enum
    Public Enum NewPage
        None
        Before
        After
    End Enum
    Public Enum RepeatStyle
        All
        OnPageIncludeNoDetail
    End Enum
    Public Enum SummaryRunning
        None
        Group
    End Enum
    Public Enum SummaryType
        PageCount
    End Enum

    Public Class ActiveReport
        Public Event DataInitialize(ByVal sender As Object, ByVal e As EventArgs)
        Public Property DataSource As Object
        Public ReadOnly Property Document As Global.DataDynamics.ActiveReports.Document.Document
            Get
                Throw New NotImplementedException()
            End Get
        End Property
        Public ReadOnly Property Sections As SectionCollection
            Get
                Throw New NotImplementedException()
            End Get
        End Property
        Public Sub LoadLayout(ByVal type As Type, ByVal strResourceName As String)
        End Sub
        Public Sub Run()
        End Sub
    End Class

    Public Class SectionCollection                          ' (invented) type of ActiveReport.Sections
        Default Public ReadOnly Property Item(ByVal strName As String) As Section
            Get
                Throw New NotImplementedException()
            End Get
        End Property
    End Class

    Public Class Section                                    ' (invented name) common base of the section classes
        Public Event Format(ByVal sender As Object, ByVal e As EventArgs)
        Public Event BeforePrint(ByVal sender As Object, ByVal e As EventArgs)
        Public Event AfterPrint(ByVal sender As Object, ByVal e As EventArgs)
        Public ReadOnly Property Controls As ARControlCollection
            Get
                Throw New NotImplementedException()
            End Get
        End Property
    End Class
    Public Class ReportHeader
        Inherits Section
    End Class
    Public Class ReportFooter
        Inherits Section
    End Class
    Public Class PageHeader
        Inherits Section
    End Class
    Public Class PageFooter
        Inherits Section
    End Class
    Public Class GroupHeader
        Inherits Section
        Public Property DataField As String
        Public Property GroupKeepTogether As GroupKeepTogether
        Public Property KeepTogether As Boolean
        Public Property NewPage As NewPage
        Public Property RepeatStyle As RepeatStyle
    End Class
    Public Class GroupFooter
        Inherits Section
    End Class
    Public Class Detail
        Inherits Section
        Public Property NewPage As NewPage
    End Class

    Public Class ARControlCollection                        ' (invented) type of Section.Controls
        Public ReadOnly Property Item(ByVal intIndex As Integer) As ARControl
            Get
                Throw New NotImplementedException()
            End Get
        End Property
    End Class
    Public Class ARControl                                  ' (invented) common base of report controls
        Public Property Visible As Boolean
    End Class
    Public Class TextBox
        Inherits ARControl
        Public Property Text As String
        Public Property Value As Object
        Public Property OutputFormat As String
        Public Property CanGrow As Boolean
        Public Property SummaryGroup As String
        Public Property SummaryRunning As SummaryRunning
        Public Property SummaryType As SummaryType
    End Class
    Public Class Label
        Inherits ARControl
        Public Property Text As String
    End Class
    Public Class Line
        Inherits ARControl
    End Class
    Public Class Shape
        Inherits ARControl
    End Class
End Namespace

Namespace Global.DataDynamics.ActiveReports.Document
    Public Class Document
        Public ReadOnly Property Printer As Printer
            Get
                Throw New NotImplementedException()
            End Get
        End Property
    End Class
    Public Class Printer                                    ' (invented name/namespace) type of Document.Printer
        Public Property Landscape As Boolean
    End Class
End Namespace

Namespace Global.DataDynamics.ActiveReports.Viewer
    Public Class Viewer                                     ' (invented name/namespace) type of frmView.Viewer1
        Public Property Document As Global.DataDynamics.ActiveReports.Document.Document
    End Class
End Namespace
