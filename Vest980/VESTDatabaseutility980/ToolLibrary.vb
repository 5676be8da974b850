' Written for this project from its callers in VelneNex (the maker's library is missing).
' Reads the tool library, ToolingAndManufacturing.mdb in the library folder (see LibraryFile.vb).
Imports Mono.Data.Sqlite

Namespace VESTDatabaseutility980
    Public Class ToolLibrary
        Public Enum VestToolType
            All = 0
            vtyp_Drill = 1
            vtyp_Flat_Bottom_Drill = 2
            vtyp_Orifice_Plug = 3
        End Enum

        Private oConn As SqliteConnection
        Private sUnit As String

        ''' <param name="LibraryPath">the library folder</param>
        ''' <param name="Unit">"MM" for millimetre tools, "Inch" for inch tools</param>
        Public Sub New(ByVal LibraryPath As String, ByVal Unit As String)
            sUnit = UnitPrefix(Unit)
            oConn = OpenLibrary(LibraryPath, {"ToolingAndManufacturing.mdb"}, {"ToolLibrary.sql"})
        End Sub

        Public Sub CloseConn()
            If oConn IsNot Nothing Then oConn.Close()
            oConn = Nothing
        End Sub

        ''' <summary>
        ''' The tools of a type in the library's unit whose diameter lies between MinDia and MaxDia (both
        ''' included), smallest first, each as "diameter;maximum depth". Nothing when there are none.
        ''' </summary>
        Public Sub GetToolsList(ByVal ToolType As VestToolType, ByVal MinDia As Double, ByVal MaxDia As Double, ByRef ToolList() As String)
            Dim oTools As DataTable = Query(oConn, "SELECT Diameter, MaxDepth FROM Tools WHERE Unit = @p0 AND (@p1 = 0 OR ToolType = @p1) " &
                                            "AND Diameter >= @p2 AND Diameter <= @p3 ORDER BY Diameter", sUnit, CInt(ToolType), MinDia, MaxDia)
            ToolList = Nothing
            If oTools.Rows.Count = 0 Then Exit Sub
            ReDim ToolList(oTools.Rows.Count - 1)
            For i As Integer = 0 To oTools.Rows.Count - 1
                ToolList(i) = CStr(CDbl(oTools.Rows(i)(0))) & ";" & CStr(CDbl(oTools.Rows(i)(1)))
            Next
        End Sub
    End Class
End Namespace
