' Checks what the add-in's start leaves behind in the host. With no licence stored, the ribbon tab
' shows only the activation group. Start-up has also created the Access settings database under
' pfFolderPath, with its SavedTemplate_Creation table and four Template_Category rows dated today
' or yesterday. The database checks read the file directly through the ACE OLE DB provider,
' outside host.Run.
Imports System.IO

''' <summary>The add-in's start in the host: the licence check and the start-up routines.</summary>
<Collection("Host")>
Public Class StartTests
    Private ReadOnly host As HostFixture

    Public Sub New(fixture As HostFixture)
        host = fixture
    End Sub

    <Fact>
    Public Sub WithNoLicenceStoredOnlyTheLicenceGroupShows()
        host.Run(
            Sub()
                ' Names of the ribbon groups currently visible on the tab.
                Dim visible = host.Ribbon.T_CAAT.Groups.Cast(Of Microsoft.Office.Tools.Ribbon.RibbonGroup)().Where(Function(g) g.Visible).Select(Function(g) g.Name).ToList()
                Assert.True(host.Ribbon.T_CAAT.Visible)
                Assert.Equal({"Group_Activate_Wincaat"}, visible)
            End Sub)
    End Sub

    <Fact>
    Public Sub StartUpCreatesTheSettingsDatabaseWithItsTables()
        Dim mdb = Path.Combine(T_CAAT.GlobalVariable1.pfFolderPath, "PRISAREX", "T_CAAT", "Prisarex.mdb")
        Assert.True(File.Exists(mdb))
        Using con As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & mdb & ";")
            con.Open()
            Dim tables = con.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, Nothing).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("TABLE_NAME"))).ToList()
            Assert.Contains("SavedTemplate_Creation", tables)
        End Using
    End Sub

    <Fact>
    Public Sub StartUpStoresTodayAsTheTemplateCategoriesCreationDate()
        Dim mdb = Path.Combine(T_CAAT.GlobalVariable1.pfFolderPath, "PRISAREX", "T_CAAT", "Prisarex.mdb")
        Dim dates As New List(Of Date)
        Using con As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & mdb & ";")
            con.Open()
            Using cmd As New OleDbCommand("Select [Create_Date] From [Template_Category]", con)
                Using reader = cmd.ExecuteReader()
                    While reader.Read()
                        dates.Add(CDate(reader(0)))
                    End While
                End Using
            End Using
        End Using
        Assert.Equal(4, dates.Count)
        ' Yesterday is allowed so that a start-up just before midnight still passes.
        Assert.All(dates, Sub(d) Assert.InRange(d, Date.Today.AddDays(-1), Date.Today))
    End Sub
End Class
