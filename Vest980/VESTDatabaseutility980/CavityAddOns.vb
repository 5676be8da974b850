' Written for this project from its callers in VelneNex (the maker's library is missing).
' Reads the add-ons of library cavities from the cavity library file (see LibraryFile.vb): the undercuts
' and the O-ring grooves (with their machining) that belong to a cavity.
Imports Mono.Data.Sqlite

Namespace VESTDatabaseutility980
    Public Class CavityAddOns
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

        ''' <summary>Whether the cavity has undercuts; with MandatoryOnly, only those that must be inserted with it.</summary>
        Public Function IsUnderCutExistForCavity(ByVal LibraryCode As Object, ByVal CavityIndex As Integer, ByVal MandatoryOnly As Boolean) As Boolean
            Dim sIndices() As String = Nothing
            GetCavityUnderCutIndices(sIndices, LibraryCode, CavityIndex, MandatoryOnly)
            Return sIndices IsNot Nothing
        End Function

        ''' <summary>The indices of the cavity's undercuts in library order; Nothing when it has none.</summary>
        Public Sub GetCavityUnderCutIndices(ByRef UnderCutIndices() As String, ByVal LibraryCode As Object, ByVal CavityIndex As Integer, ByVal MandatoryOnly As Boolean)
            UnderCutIndices = FirstColumn(Query(oConn, "SELECT UnderCutIndex FROM UnderCuts WHERE LibraryCode = @p0 AND CavityIndex = @p1 " &
                                                "AND (@p2 = 0 OR IsMandatory <> 0) ORDER BY UnderCutIndex", CLng(LibraryCode), CavityIndex, If(MandatoryOnly, 1, 0)))
        End Sub

        ''' <summary>The sizes of an undercut; Nothing when there is no undercut of that index.</summary>
        Public Function GetUnderCutInfo(ByVal UnderCutIndex As Integer) As UnderCutProperty
            Dim oTable As DataTable = Query(oConn, "SELECT * FROM UnderCuts WHERE UnderCutIndex = @p0", UnderCutIndex)
            If oTable.Rows.Count = 0 Then Return Nothing
            Dim oRow As DataRow = oTable.Rows(0)
            Dim oUnderCut As New UnderCutProperty
            oUnderCut.UnderCutCenterOffset = CDbl(oRow("CenterOffset"))
            oUnderCut.UnderCutHeight = CDbl(oRow("Height"))
            oUnderCut.UnderCutDepth = CDbl(oRow("Depth"))
            oUnderCut.UnderCutDiameter = CDbl(oRow("Diameter"))
            oUnderCut.UnderCutRotationAngle = CDbl(oRow("RotationAngle"))
            Return oUnderCut
        End Function

        Public Function IsOringGrooveExistForCavity(ByVal LibraryCode As Object, ByVal CavityIndex As Integer, ByVal FootprintIndex As Integer) As Boolean
            Return GetOringIndexForCavity(LibraryCode, CavityIndex, FootprintIndex) <> -1
        End Function

        ''' <summary>The index of the cavity's O-ring groove (for a cavity inside a footprint, that footprint's), -1 when it has none.</summary>
        Public Function GetOringIndexForCavity(ByVal LibraryCode As Object, ByVal CavityIndex As Integer, ByVal FootprintIndex As Integer) As Integer
            Dim oTable As DataTable = Query(oConn, "SELECT OringIndex FROM OringGrooves WHERE LibraryCode = @p0 AND CavityIndex = @p1 AND FootprintIndex = @p2",
                                            CLng(LibraryCode), CavityIndex, FootprintIndex)
            If oTable.Rows.Count = 0 Then Return -1
            Return CInt(oTable.Rows(0)(0))
        End Function

        ''' <summary>The sizes of an O-ring groove; Nothing when there is no groove of that index.</summary>
        Public Function GetOringGrooveInfo(ByVal OringIndex As Integer) As OringGrooveProperty
            Dim oTable As DataTable = Query(oConn, "SELECT * FROM OringGrooves WHERE OringIndex = @p0", OringIndex)
            If oTable.Rows.Count = 0 Then Return Nothing
            Dim oRow As DataRow = oTable.Rows(0)
            Dim oGroove As New OringGrooveProperty
            oGroove.GrooveOuterDia = CStr(oRow("GrooveOuterDia"))
            oGroove.GrooveWidth = CStr(oRow("GrooveWidth"))
            oGroove.GrooveLength = CStr(oRow("GrooveLength"))
            oGroove.GrooveRadius = CStr(oRow("GrooveRadius"))
            oGroove.IsCounterBore = CLng(oRow("IsCounterBore")) <> 0
            oGroove.DashNumber = CStr(oRow("DashNumber"))
            Return oGroove
        End Function

        ''' <summary>The machining of an O-ring groove in order: columns MachiningOperation, MachiningToolName, MachiningDiameter, MachiningDepth.</summary>
        Public Sub GetOringMachiningInfo(ByRef Machining As DataTable, ByVal OringIndex As Integer)
            Machining = Query(oConn, "SELECT MachiningOperation, MachiningToolName, MachiningDiameter, MachiningDepth FROM OringMachining " &
                              "WHERE OringIndex = @p0 ORDER BY OperationNo", OringIndex)
        End Sub
    End Class

    ''' <summary>Where a cavity is in the library, and which of its undercuts is meant.</summary>
    Public Class CavityUnderCutProperty
        Public LibraryCode As String
        Public CavityIndex As String
        Public FootprintIndex As String
        Public UnderCutIndex As Long
    End Class

    ''' <summary>Where a cavity is in the library, and its O-ring groove.</summary>
    Public Class CavityOringGrooveProperty
        Public LibraryCode As String
        Public CavityIndex As String
        Public FootprintIndex As String
        Public OringIndex As Integer
    End Class

    Public Class UnderCutProperty
        Public UnderCutCenterOffset As Double
        Public UnderCutHeight As Double
        Public UnderCutDepth As Double
        Public UnderCutDiameter As Double
        Public UnderCutRotationAngle As Double
    End Class

    Public Class OringGrooveProperty
        Public GrooveOuterDia As String
        Public GrooveWidth As String
        Public GrooveLength As String
        Public GrooveRadius As String
        Public IsCounterBore As Boolean
        Public DashNumber As String
    End Class
End Namespace
