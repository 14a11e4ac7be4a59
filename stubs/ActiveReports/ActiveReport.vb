' Stand-in for the DataDynamics ActiveReports engine, which no package registry serves. It holds
' only what RptBumon_Out and the form call: a layout read from an embedded .rpx (sections holding
' Label, TextBox and Line controls), Fields, the DataInitialize, FetchData and Format events, and
' Run, which records each printed line in Document. One page, no summaries, no drawing.

Public Class ActiveReport
    Public Class FetchEventArgs
        Inherits EventArgs
        Public EOF As Boolean
    End Class

    Public Event DataInitialize As EventHandler
    Public Event FetchData(ByVal sender As Object, ByVal eArgs As FetchEventArgs)
    Public ReadOnly Fields As New FieldCollection
    Public ReadOnly Sections As New SectionCollection
    Public ReadOnly Document As New Document

    ''' <summary>Builds the sections and controls from the .rpx resource in the type's assembly.</summary>
    Public Sub LoadLayout(ByVal t As Type, ByVal name As String)
        Dim xLayout = XDocument.Load(t.Assembly.GetManifestResourceStream(name))
        For Each xSection In xLayout.Root.Elements
            Dim sec As Section = Activator.CreateInstance(Type.GetType(GetType(Section).Namespace & "." & xSection.Name.LocalName))
            sec.Name = xSection.@Name
            sec.Report = Me
            For Each xControl In xSection.Elements
                Dim ctl As ARControl = Activator.CreateInstance(Type.GetType(GetType(Section).Namespace & "." & xControl.Name.LocalName))
                ctl.Text = xControl.@Text
                ctl.DataField = xControl.@DataField
                sec.Controls.Add(ctl)
            Next
            Sections.Add(sec)
        Next
    End Sub

    ''' <summary>Prints the sections in layout order, the Detail once for each fetched record.</summary>
    Public Sub Run()
        RaiseEvent DataInitialize(Me, EventArgs.Empty)
        For Each sec In Sections
            Dim eArgs As New FetchEventArgs
            Do While TypeOf sec Is Detail
                eArgs.EOF = True
                RaiseEvent FetchData(Me, eArgs)
                If eArgs.EOF Then Exit Do
                sec.Print()
            Loop
            If Not TypeOf sec Is Detail Then sec.Print()
        Next
    End Sub
End Class

Public Class Field
    Public Name As String
    Public Value As Object
End Class

Public Class FieldCollection
    Inherits ObjectModel.KeyedCollection(Of String, Field)
    Public Overloads Sub Add(ByVal name As String)
        Add(New Field With {.Name = name})
    End Sub
    Protected Overrides Function GetKeyForItem(ByVal item As Field) As String
        Return item.Name
    End Function
End Class

Public Class SectionCollection
    Inherits ObjectModel.KeyedCollection(Of String, Section)
    Protected Overrides Function GetKeyForItem(ByVal item As Section) As String
        Return item.Name
    End Function
End Class

Public MustInherit Class Section
    Public Name As String
    Public Report As ActiveReport
    Public BackColor As Color
    Public ReadOnly Controls As New List(Of ARControl)
    Public Event Format As EventHandler

    ''' <summary>Binds each control's DataField, raises Format and records the line.</summary>
    Public Sub Print()
        For Each ctl In Controls
            If ctl.DataField <> "" Then ctl.Text = Convert.ToString(Report.Fields(ctl.DataField).Value)
        Next
        RaiseEvent Format(Me, EventArgs.Empty)
        Report.Document.Lines.Add(New PrintedLine With {.Section = Name, .BackColor = BackColor,
            .Texts = Controls.Where(Function(ctl) ctl.Visible).Select(Function(ctl) ctl.Text).ToList()})
    End Sub

    ''' <summary>Marks the line being printed; a backslash splits the text into tree levels.</summary>
    Public Sub AddBookmark(ByVal text As String)
        Report.Document.Bookmarks.Add(New KeyValuePair(Of String, Integer)(text, Report.Document.Lines.Count))
    End Sub
End Class

Public Class ReportHeader : Inherits Section : End Class
Public Class PageHeader : Inherits Section : End Class
Public Class GroupHeader : Inherits Section : End Class
Public Class Detail : Inherits Section : End Class
Public Class GroupFooter : Inherits Section : End Class
Public Class PageFooter : Inherits Section : End Class
Public Class ReportFooter : Inherits Section : End Class

Public MustInherit Class ARControl
    Public Property Text As String
    Public DataField As String
    Public Visible As Boolean = True
End Class

Public Class Label : Inherits ARControl : End Class
Public Class TextBox : Inherits ARControl : End Class
Public Class Line : Inherits ARControl : End Class

Public Class PrintedLine
    Public Section As String
    Public BackColor As Color
    Public Texts As List(Of String)
End Class

Public Class Document
    Public ReadOnly Lines As New List(Of PrintedLine)
    ''' <summary>Bookmark text and the index of its line in Lines.</summary>
    Public ReadOnly Bookmarks As New List(Of KeyValuePair(Of String, Integer))
End Class
