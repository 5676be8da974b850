Option Strict Off
Option Explicit On
Imports SolidWorks.Interop.sldworks
Imports VestLocalization

''' <summary>
''' Finds the library of a cavity handed over from the schematic without one
''' (EditCavity.InsertCavityfromSchematic). The libraries of the cavity library that hold the
''' cavity name are the candidates: one is returned as it is, several are offered in a list, none
''' gives an empty name, and so does Cancel. Written for this build from its caller.
''' </summary>
Public Class frmMultipleLib
    Inherits System.Windows.Forms.Form

    Public sA As SldWorks

    Private Shared resManager As VestLocalization.ResManager

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        If Not resManager Is Nothing Then
            resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        End If
    End Sub

    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        frmMultipleLib.resManager = oResourceManager
    End Sub

    Public Function GetLibName(ByVal ComponentID As String, ByVal CavityName As String, ByVal UnitOfMeasurement As String, ByVal IsFootPrint As Boolean) As String
        Dim cavityLibrary As VESTDatabaseutility980.CavityLibrary = Nothing
        Dim outLibraryList() As String = Nothing
        GetLibName = String.Empty
        Try
            Dim layoutVariable As New VESTReadCavityData980.Extensions.classes.LayoutVariables(sA, sA.ActiveDoc)
            Dim libPath As String = mdlInsertCavity.UnqualifyPath(layoutVariable.LibraryPath)
            If libPath = "" Then
                MsgBox(resManager.GetString("TheLibraryPathCouldNotBeFound"), MsgBoxStyle.Information, "MDTools")
                Exit Function
            End If
            cavityLibrary = New VESTDatabaseutility980.CavityLibrary(libPath, UnitOfMeasurement)
            cavityLibrary.PopulateLibraryName(outLibraryList)
            If Not outLibraryList Is Nothing Then
                For i As Integer = 0 To UBound(outLibraryList)
                    If cavityLibrary.IsCavityExists(outLibraryList(i), CavityName) Then lstLibraryName.Items.Add(outLibraryList(i))
                Next
            End If
        Catch ex As Exception
        Finally
            If Not cavityLibrary Is Nothing Then cavityLibrary.CloseConn()
        End Try

        If lstLibraryName.Items.Count = 0 Then
            MsgBox(resManager.GetString("CavityDataDoestExist") & " (" & ComponentID & ": " & CavityName & ")", MsgBoxStyle.Information, "MDTools")
        ElseIf lstLibraryName.Items.Count = 1 Then
            GetLibName = lstLibraryName.Items(0).ToString
        Else
            lblCavity.Text = ComponentID & ": " & CavityName
            lstLibraryName.SelectedIndex = 0
            If Me.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                GetLibName = lstLibraryName.SelectedItem.ToString
            End If
        End If
    End Function
End Class
