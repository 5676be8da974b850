' Written for this project from its callers in VelneNex (the maker's library is missing).
' Reads the cavity library file (see LibraryFile.vb): libraries, their cavities, and a cavity with its
' steps, ports and machining, filled into a VESTManifold980.Cavity.
Imports Mono.Data.Sqlite

Namespace VESTDatabaseutility980
    Public Class CavityLibrary
        Private oConn As SqliteConnection

        ''' <param name="LibraryPath">the library folder</param>
        ''' <param name="Unit">"MM" for the millimetre library, "INCH" or "Inch" for the inch library</param>
        Public Sub New(ByVal LibraryPath As String, ByVal Unit As String)
            Dim sPrefix As String = UnitPrefix(Unit)
            oConn = OpenLibrary(LibraryPath, {sPrefix & "VESTMDToolsLibrary.mdb", sPrefix & "VESTMDToolsLibrary.accdb"},
                                {"CavityLibrarySchema.sql", "CavityLibrary" & sPrefix & ".sql"})
        End Sub

        Public Sub CloseConn()
            If oConn IsNot Nothing Then oConn.Close()
            oConn = Nothing
        End Sub

        ''' <summary>The names of all libraries; Nothing when there are none.</summary>
        Public Sub PopulateLibraryName(ByRef LibraryNames() As String)
            LibraryNames = FirstColumn(Query(oConn, "SELECT LibraryName FROM Libraries ORDER BY LibraryName"))
        End Sub

        ''' <summary>The names of the cavities and footprints of a library (not the cavities inside footprints); Nothing when there are none.</summary>
        Public Sub PopulateCavityList(ByVal LibraryName As String, ByRef CavityNames() As String)
            CavityNames = GetCavitiesInALibrary(LibraryName, False, 0, False, "")
        End Sub

        ''' <summary>
        ''' The libraries that hold a cavity of the given type ("" for all), e.g. "BH" for the bolt hole
        ''' libraries. With FootprintsOnly only footprints count. Nothing when there are none.
        ''' </summary>
        Public Function GetLibraries(ByVal FootprintsOnly As Boolean, ByVal Reserved As Integer, ByVal Reserved2 As Boolean, ByVal CavityType As String) As String()
            Return FirstColumn(Query(oConn, "SELECT DISTINCT l.LibraryName FROM Libraries l JOIN Cavities c ON c.LibraryCode = l.LibraryCode " &
                                     "WHERE c.ParentCavityIndex IS NULL AND (@p0 = '' OR c.CavityType = @p0) AND (@p1 = 0 OR c.IsFootPrint <> 0) " &
                                     "ORDER BY l.LibraryName", CavityType, If(FootprintsOnly, 1, 0)))
        End Function

        ''' <summary>The cavities of a library of the given type ("" for all); Nothing when there are none.</summary>
        Public Function GetCavitiesInALibrary(ByVal LibraryName As String, ByVal FootprintsOnly As Boolean, ByVal Reserved As Integer, ByVal Reserved2 As Boolean, ByVal CavityType As String) As String()
            Return FirstColumn(Query(oConn, "SELECT c.CavityName FROM Cavities c JOIN Libraries l ON c.LibraryCode = l.LibraryCode " &
                                     "WHERE l.LibraryName = @p0 AND c.ParentCavityIndex IS NULL AND (@p1 = '' OR c.CavityType = @p1) " &
                                     "AND (@p2 = 0 OR c.IsFootPrint <> 0) ORDER BY c.CavityName", LibraryName, CavityType, If(FootprintsOnly, 1, 0)))
        End Function

        Public Function IsCavityExists(ByVal LibraryName As String, ByVal CavityName As String) As Boolean
            Return FindCavity(LibraryName, CavityName) IsNot Nothing
        End Function

        ''' <summary>
        ''' The cavity (or footprint) of the library, or Nothing when the library has none of that name.
        ''' ChildCavities gets the cavities of a footprint (each placed by CavityXDim/CavityYDim), Nothing for a plain cavity.
        ''' </summary>
        Public Function GetSelectedCavity(ByVal LibraryName As String, ByVal CavityName As String, ByRef ChildCavities() As VESTManifold980.Cavity) As VESTManifold980.Cavity
            ChildCavities = Nothing
            Dim oRow As DataRow = FindCavity(LibraryName, CavityName)
            If oRow Is Nothing Then Return Nothing
            Dim oChildren As DataTable = Query(oConn, "SELECT * FROM Cavities WHERE ParentCavityIndex = @p0 ORDER BY CavityIndex", oRow("CavityIndex"))
            If oChildren.Rows.Count > 0 Then
                ReDim ChildCavities(oChildren.Rows.Count - 1)
                For i As Integer = 0 To oChildren.Rows.Count - 1
                    ChildCavities(i) = ReadCavity(oChildren.Rows(i), LibraryName)
                Next
            End If
            Return ReadCavity(oRow, LibraryName)
        End Function

        ''' <summary>
        ''' "LibraryCode;CavityIndex;FootprintIndex" of the named cavity: FootprintIndex is the index of the
        ''' footprint that holds it, -1 for a cavity of its own. Inside a footprint the cavity is told apart by
        ''' its port application name. "" when the library has no such cavity.
        ''' </summary>
        Public Function GetLibraryCodeCavityIndexAndFootPrintIndex(ByVal LibraryName As String, ByVal CavityName As String, ByVal PortApplicationName As String) As String
            Dim oTable As DataTable = Query(oConn, "SELECT c.LibraryCode, c.CavityIndex, COALESCE(c.ParentCavityIndex, -1) FROM Cavities c " &
                                            "JOIN Libraries l ON c.LibraryCode = l.LibraryCode WHERE l.LibraryName = @p0 AND c.CavityName = @p1 " &
                                            "ORDER BY (COALESCE(c.PortApplicationName, '') = @p2) DESC, c.ParentCavityIndex IS NOT NULL, c.CavityIndex LIMIT 1",
                                            LibraryName, CavityName, If(PortApplicationName, ""))
            If oTable.Rows.Count = 0 Then Return ""
            Return oTable.Rows(0)(0).ToString & ";" & oTable.Rows(0)(1).ToString & ";" & oTable.Rows(0)(2).ToString
        End Function

        Private Function FindCavity(ByVal LibraryName As String, ByVal CavityName As String) As DataRow
            Dim oTable As DataTable = Query(oConn, "SELECT c.* FROM Cavities c JOIN Libraries l ON c.LibraryCode = l.LibraryCode " &
                                            "WHERE l.LibraryName = @p0 AND c.CavityName = @p1 AND c.ParentCavityIndex IS NULL", LibraryName, CavityName)
            If oTable.Rows.Count = 0 Then Return Nothing
            Return oTable.Rows(0)
        End Function

        ' Columns of Cavities that are not properties of the cavity.
        Private Shared ReadOnly sKeyColumns() As String = {"CavityIndex", "LibraryCode", "ParentCavityIndex"}

        ''' <summary>A cavity from its row: every other column of Cavities is the cavity property of that name; then steps, ports (their number is NumberOfPorts) and machining.</summary>
        Private Function ReadCavity(ByVal oRow As DataRow, ByVal LibraryName As String) As VESTManifold980.Cavity
            Dim oCavity As New VESTManifold980.Cavity
            For Each oColumn As DataColumn In oRow.Table.Columns
                If Array.IndexOf(sKeyColumns, oColumn.ColumnName) < 0 AndAlso Not IsDBNull(oRow(oColumn)) Then
                    CallByName(oCavity, oColumn.ColumnName, CallType.Let, oRow(oColumn))
                End If
            Next
            oCavity.LibraryName = LibraryName
            Dim nIndex As Object = oRow("CavityIndex")
            For Each oStep As DataRow In Query(oConn, "SELECT StepNo, Dia, Depth, Angle FROM CavitySteps WHERE CavityIndex = @p0", nIndex).Rows
                Dim n As Short = CShort(oStep("StepNo"))
                If Not IsDBNull(oStep("Dia")) Then oCavity.SetCircleDia(n, CStr(oStep("Dia")))
                If Not IsDBNull(oStep("Depth")) Then oCavity.SetCircleDepth(n, CStr(oStep("Depth")))
                If Not IsDBNull(oStep("Angle")) Then oCavity.SetCircleAngle(n, CStr(oStep("Angle")))
            Next
            Dim oPorts As DataTable = Query(oConn, "SELECT * FROM CavityPorts WHERE CavityIndex = @p0", nIndex)
            oCavity.NumberOfPorts = oPorts.Rows.Count
            For Each oPort As DataRow In oPorts.Rows
                Dim n As Short = CShort(oPort("PortNo"))
                If Not IsDBNull(oPort("Dia")) Then oCavity.SetPortDia(n, CStr(oPort("Dia")))
                If Not IsDBNull(oPort("Depth")) Then oCavity.SetPortDepth(n, CStr(oPort("Depth")))
                If Not IsDBNull(oPort("NetName")) Then oCavity.SetPortNetName(n, CStr(oPort("NetName")))
                If Not IsDBNull(oPort("Flow")) Then oCavity.SetPortFlow(n, CDbl(oPort("Flow")))
                If Not IsDBNull(oPort("ConnectionType")) Then oCavity.SetPortConnectionType(n, CStr(oPort("ConnectionType")))
                If Not IsDBNull(oPort("ConnectingCavity")) Then oCavity.SetPortConnectingCavity(n, CStr(oPort("ConnectingCavity")))
            Next
            For Each oOp As DataRow In Query(oConn, "SELECT * FROM CavityMachining WHERE CavityIndex = @p0", nIndex).Rows
                Dim n As Short = CShort(oOp("OperationNo"))
                If Not IsDBNull(oOp("Operation")) Then oCavity.SetMachineOperation(n, CStr(oOp("Operation")))
                If Not IsDBNull(oOp("Tool")) Then oCavity.SetMachineTool(n, CStr(oOp("Tool")))
                If Not IsDBNull(oOp("Dia")) Then oCavity.SetMachineDia(n, CStr(oOp("Dia")))
                If Not IsDBNull(oOp("Depth")) Then oCavity.SetMachineDepth(n, CStr(oOp("Depth")))
            Next
            Return oCavity
        End Function
    End Class
End Namespace
