' Stand-in for the CAD host's COM API, which can't be had here: not a CAD system, only the
' members that main_form calls. A model is a plain text file, one configuration name a line
' (the first one active); a drawing keeps its views and saves them as TEXT entities of an
' ASCII DXF. The host starts with the model named by SLDWORKS_ACTIVEDOC open, and its drawing
' template is the path in SLDWORKS_DRAWING_TEMPLATE.

<Runtime.InteropServices.ProgId("SldWorks.Application")>
Public Class SldWorks

    ' One host a process: every instance sees the same open documents, the last one active.
    ' With none open the host is not running, and the next instance starts it anew.
    Friend Shared ReadOnly Docs As New List(Of ModelDoc2)

    Public Sub New()
        Dim path As String = Environment.GetEnvironmentVariable("SLDWORKS_ACTIVEDOC")
        If Docs.Count = 0 AndAlso Not String.IsNullOrEmpty(path) Then
            Docs.Add(New ModelDoc2(IO.Path.GetFullPath(path), IO.File.ReadAllLines(path)))
        End If
    End Sub

    Public ReadOnly Property ActiveDoc As ModelDoc2
        Get
            Return Docs.LastOrDefault()
        End Get
    End Property

    ' The only preference asked for is 10, the default drawing template.
    Public Function GetUserPreferenceStringValue(ByVal userPreferenceValue As Integer) As String
        Return If(Environment.GetEnvironmentVariable("SLDWORKS_DRAWING_TEMPLATE"), "")
    End Function

    Public Function NewDocument(ByVal templateName As String, ByVal paperSize As Integer, ByVal width As Double, ByVal height As Double) As ModelDoc2
        Docs.Add(New DrawingDoc(width, height))
        Return ActiveDoc
    End Function

    ' Closes the active document; the one opened before it becomes active again.
    Public Sub CloseDoc(ByVal name As String)
        If Docs.Count > 0 Then Docs.RemoveAt(Docs.Count - 1)
    End Sub

End Class

Public Class ModelDoc2

    Private ReadOnly PathName As String
    Private ReadOnly Configurations As New List(Of Configuration)
    Private Active As Configuration

    Friend Sub New(ByVal pathName As String, ByVal configurationNames As IEnumerable(Of String))
        Me.PathName = pathName
        For Each configName In configurationNames.Where(Function(line) line.Trim() <> "")
            Configurations.Add(New Configuration With {.Name = configName.Trim()})
        Next
        Active = Configurations.FirstOrDefault()
    End Sub

    ' 1 part, 2 assembly, 3 drawing, 0 anything else.
    Public Shadows Function [GetType]() As Integer
        Select Case IO.Path.GetExtension(PathName).ToLowerInvariant()
            Case ".sldprt" : Return 1
            Case ".sldasm" : Return 2
            Case ".slddrw" : Return 3
        End Select
        Return If(TypeOf Me Is DrawingDoc, 3, 0)
    End Function

    Public Function GetPathName() As String
        Return PathName
    End Function

    Public Function GetActiveConfiguration() As Configuration
        Return Active
    End Function

    Public Function GetConfigurationNames() As String()
        Return Configurations.Select(Function(config) config.Name).ToArray()
    End Function

    Public Function GetConfigurationByName(ByVal name As String) As Configuration
        Return Configurations.FirstOrDefault(Function(config) config.Name = name)
    End Function

    Public Function ShowConfiguration2(ByVal configurationName As String) As Boolean
        Dim config As Configuration = GetConfigurationByName(configurationName)
        If config Is Nothing Then Return False
        Active = config
        Return True
    End Function

    ' There is no screen to fit the view to.
    Public Sub ViewZoomtofit2()
    End Sub

    ' Only a drawing can be saved as a DXF.
    Public Overridable Function SaveAs3(ByVal newName As String, ByVal saveAsVersion As Integer, ByVal options As Integer) As Boolean
        Return False
    End Function

End Class

Public Class Configuration

    Public Property Name As String

End Class

Public Class View

    Friend Name As String
    Friend X As Double
    Friend Y As Double

End Class

Public Class DrawingDoc
    Inherits ModelDoc2

    Private ReadOnly Views As New List(Of View)
    Private SheetWidth As Double
    Private SheetHeight As Double

    Friend Sub New(ByVal width As Double, ByVal height As Double)
        MyBase.New("", {})
        SheetWidth = width
        SheetHeight = height
    End Sub

    ' Adds a view of the open model with that path, in the configuration active in it now;
    ' Nothing when no such model is open.
    Public Function CreateDrawViewFromModelView3(ByVal modelName As String, ByVal viewName As String, ByVal locX As Double, ByVal locY As Double, ByVal locZ As Double) As View
        Dim model As ModelDoc2 = SldWorks.Docs.FirstOrDefault(Function(doc) doc.GetPathName() = modelName)
        If model Is Nothing Then Return Nothing
        Dim view As New View With {.Name = viewName & " " & model.GetActiveConfiguration().Name, .X = locX, .Y = locY}
        Views.Add(view)
        Return view
    End Function

    Public Function SetupSheet5(ByVal name As String, ByVal paperSize As Integer, ByVal templateIn As Integer, ByVal scale1 As Double, ByVal scale2 As Double, ByVal firstAngle As Boolean, ByVal templateName As String, ByVal width As Double, ByVal height As Double, ByVal propertyViewName As String, ByVal removeModifiedNotes As Boolean) As Boolean
        SheetWidth = width
        SheetHeight = height
        Return True
    End Function

    ' Writes the sheet's size as the drawing limits and each view as a TEXT entity at its
    ' position, all in millimetres. A file that can't be written is reported by returning False.
    Public Overrides Function SaveAs3(ByVal newName As String, ByVal saveAsVersion As Integer, ByVal options As Integer) As Boolean
        Dim dxf As New Text.StringBuilder()
        Dim add = Sub(code As Integer, value As Object) dxf.Append(code).Append(vbCrLf).Append(Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)).Append(vbCrLf)
        Dim mm = Function(metres As Double) Math.Round(metres * 1000, 6)
        add(0, "SECTION") : add(2, "HEADER")
        add(9, "$LIMMIN") : add(10, 0) : add(20, 0)
        add(9, "$LIMMAX") : add(10, mm(SheetWidth)) : add(20, mm(SheetHeight))
        add(0, "ENDSEC") : add(0, "SECTION") : add(2, "ENTITIES")
        For Each view In Views
            add(0, "TEXT") : add(8, "0")
            add(10, mm(view.X)) : add(20, mm(view.Y)) : add(30, 0)
            add(40, 2.5) : add(1, view.Name)
        Next
        add(0, "ENDSEC") : add(0, "EOF")
        Try
            IO.File.WriteAllText(newName, dxf.ToString(), Text.Encoding.ASCII)
        Catch ex As Exception When TypeOf ex Is IO.IOException OrElse TypeOf ex Is UnauthorizedAccessException
            Return False
        End Try
        Return True
    End Function

End Class
