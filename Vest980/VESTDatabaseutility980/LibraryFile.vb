' Written for this project from its callers in VelneNex (the maker's library is missing).
' The cavity library and the tool library are the files the code names, in the library folder
' (LayoutVariables.LibraryPath): MMVESTMDToolsLibrary.mdb / InchVESTMDToolsLibrary.mdb (or .accdb) and
' ToolingAndManufacturing.mdb. Access's engine can't be had on Linux: here these files are SQLite
' databases, read with ADO.NET through Mono.Data.Sqlite. A named file that is missing from the folder is
' made at first use from the SQL scripts embedded in Vest980.dll (Vest980/Data/*.sql: the schema and a
' small sample library).
Imports Mono.Data.Sqlite

Namespace VESTDatabaseutility980
    Friend Module LibraryFile
        ''' <summary>Opens the first of the named files that is in the folder; if none is, makes the first from the scripts.</summary>
        Friend Function OpenLibrary(ByVal sFolder As String, ByVal sFileNames() As String, ByVal sScripts() As String) As SqliteConnection
            If sFolder Is Nothing OrElse Not IO.Directory.Exists(sFolder) Then
                Throw New IO.DirectoryNotFoundException("The library folder does not exist: " & sFolder)
            End If
            Dim sFile As String = Nothing
            For Each sName As String In sFileNames
                If IO.File.Exists(IO.Path.Combine(sFolder, sName)) Then
                    sFile = IO.Path.Combine(sFolder, sName)
                    Exit For
                End If
            Next
            Dim bNew As Boolean = (sFile Is Nothing)
            If bNew Then sFile = IO.Path.Combine(sFolder, sFileNames(0))
            Dim oConn As New SqliteConnection("Data Source=" & sFile & ";Version=3;")
            oConn.Open()
            If bNew Then
                For Each sScript As String In sScripts
                    Using oCmd As New SqliteCommand(ReadScript(sScript), oConn)
                        oCmd.ExecuteNonQuery()
                    End Using
                Next
            End If
            Return oConn
        End Function

        Private Function ReadScript(ByVal sName As String) As String
            Using oStream As IO.Stream = GetType(LibraryFile).Assembly.GetManifestResourceStream("VESTDatabaseutility980." & sName)
                Using oReader As New IO.StreamReader(oStream)
                    Return oReader.ReadToEnd()
                End Using
            End Using
        End Function

        ''' <summary>Runs a query whose values are given as parameters (@p0, @p1 ...) and returns its rows.</summary>
        Friend Function Query(ByVal oConn As SqliteConnection, ByVal sSql As String, ByVal ParamArray oValues() As Object) As DataTable
            Using oCmd As New SqliteCommand(sSql, oConn)
                For i As Integer = 0 To oValues.Length - 1
                    oCmd.Parameters.AddWithValue("@p" & i, oValues(i))
                Next
                Dim oTable As New DataTable
                Using oAdapter As New SqliteDataAdapter(oCmd)
                    oAdapter.Fill(oTable)
                End Using
                Return oTable
            End Using
        End Function

        ''' <summary>The first column of the rows as strings, or Nothing when there are none.</summary>
        Friend Function FirstColumn(ByVal oTable As DataTable) As String()
            If oTable.Rows.Count = 0 Then Return Nothing
            Dim sList(oTable.Rows.Count - 1) As String
            For i As Integer = 0 To oTable.Rows.Count - 1
                sList(i) = CStr(oTable.Rows(i)(0))
            Next
            Return sList
        End Function

        ''' <summary>"MM" for a millimetre library, "Inch" for any other unit ("INCH", "Inch").</summary>
        Friend Function UnitPrefix(ByVal sUnit As String) As String
            If UCase(Trim(sUnit)) = "MM" Then Return "MM"
            Return "Inch"
        End Function
    End Module
End Namespace
