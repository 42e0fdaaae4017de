' Stand-in for the suite's Excel-template report control (CKRVBRCONTROL), whose report engine cannot
' be had here: only the members that DALLAVIK uses. It keeps what the code sets, page by page, and
' XlsPrintMain writes the finished report as a plain text file in the temporary folder.
Imports System.Text
Imports System.Windows

''' <summary>
''' One report: its template geometry, output mode and the report built through VbReportCtrl.
''' </summary>
Public Class ElrezoVbrControl

    ''' <summary>Detail rows in one column of the template page.</summary>
    Public ReadOnly Property PageMeisaiCount As Integer = 30
    ''' <summary>Template rows taken by one detail.</summary>
    Public ReadOnly Property MeisaiRowCount As Integer = 1

    Public Property OwnerWindow As Window
    ''' <summary>The caller's print mode (print, preview, Excel, PDF, CSV), written in the header.</summary>
    Public Property IsPrintMode As Integer
    Public Property IsShowSaveDialog As Boolean
    Public ReadOnly Property VbReportCtrl As New ElrezoVbrControlClass

    Private ReadOnly m_strReportName As String

    Public Sub New(ByVal reportName As String, ByVal templatePath As String, ByVal isExcelTemplate As Boolean)
        m_strReportName = reportName
    End Sub

    Public Function XlsPrintStart() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Writes the finished report to the temporary folder as reportName.txt.
    ''' </summary>
    Public Function XlsPrintMain() As Boolean
        Dim sb As New StringBuilder
        sb.AppendLine(String.Format("{0} (mode {1})", m_strReportName, IsPrintMode))
        For Each page As List(Of String) In VbReportCtrl.Pages
            sb.AppendLine("----")
            For Each line As String In page
                sb.AppendLine(line)
            Next
        Next
        IO.File.WriteAllText(IO.Path.Combine(IO.Path.GetTempPath(), m_strReportName & ".txt"), sb.ToString())
        Return True
    End Function

    Public Sub Close()
    End Sub

End Class

''' <summary>
''' The report being built: one list of "cell = value" lines for each page.
''' </summary>
Public Class ElrezoVbrControlClass

    Friend ReadOnly Pages As New List(Of List(Of String))

    Public Sub ReportStart()
        Pages.Clear()
    End Sub

    Public Sub ReportFile()
    End Sub

    Public Sub PageStart(ByVal sheetName As String, ByVal pageName As String)
        PageNext()
    End Sub

    Public Sub PageName(ByVal name As String)
        SetCellValue("PageName", name)
    End Sub

    Public Sub PageRepeat(ByVal count As Integer)
    End Sub

    Public Sub PageNext()
        Pages.Add(New List(Of String))
    End Sub

    Public Sub PageEnd()
    End Sub

    Public Sub ReportEnd()
    End Sub

    Public Sub SetCellValue(ByVal cellName As String, ByVal value As Object)
        Pages(Pages.Count - 1).Add(String.Format("{0} = {1}", cellName, value))
    End Sub

    Public Sub SetCellValue(ByVal cellName As String, ByVal value As Object, ByVal x As Integer, ByVal y As Integer)
        SetCellValue(String.Format("{0}[{1},{2}]", cellName, x, y), value)
    End Sub

End Class
