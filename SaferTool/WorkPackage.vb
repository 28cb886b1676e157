''' <summary>
''' Bundles one web task: its work code, target address and post body, plus its outcome state,
''' results, parsed entries and nodes, chosen entry and PDF.
''' </summary>
Public Class WorkPackage

    Public WorkCode As WorkCodeENUM
 
    Public Property URI As Uri
    Public Property postData As String
    Public Property State As InternetPageIO.IOStatesENUM
    Public Property Results As String
    Public Property Success As Boolean
    Public Property Message As String
    Public Property Handled As Boolean = False

    ''' <summary>
    ''' Starts as an empty list, unlike CurNodes and SelectedEntry, which stay Nothing until
    ''' assigned.
    ''' </summary>
    Public Entries As New List(Of Entry)
    Public CurNodes As List(Of MIL.Html.HtmlNode)
    Public SelectedEntry As Entry

    Public PDF As String

    ''' <summary>
    ''' Each value is set explicitly, so a code keeps its number if members are reordered.
    ''' </summary>
    Public Enum WorkCodeENUM As Short
        GetBasePage = 0
        GetDetailsPage = 1
        GetPDFFile = 2

        GetForm3ByUSDOTNumber = 3
        GetForm3ByMCMXNumber = 4
        GetForm3ByName = 5
        GetForm3Detail = 6
        GetPDFPart1 = 7
        GetPDFPart2 = 8

    End Enum

End Class
