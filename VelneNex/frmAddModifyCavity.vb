' Declares the state of a Windows Forms dialog: SolidWorks session and part references, a cavity
' object, a chosen face, unit and text values, and position offsets.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmAddModifyCavity
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Private swApp As SolidWorks.Interop.sldworks.SldWorks
    Private partDoc As SolidWorks.Interop.sldworks.ModelDoc2
    Private oScreenGraphics As System.Drawing.Graphics
    Private feature As Object
    Private oBoltHoleFace As SolidWorks.Interop.sldworks.Face
    ''' <summary>
    ''' Dim at class level declares a private field, like the Private members.
    ''' </summary>
    Dim cavity As VESTManifold980.Cavity
    Private LengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e
    Private strCavityType As String
    Private cavityUpdated As Boolean
    Private currentTextBoxText As String
    ''' <summary>
    ''' Shared, so one value serves the whole type, not each form.
    ''' </summary>
    Private Shared myInstance As frmAddModifyCavity
    Private maxDrillDiaStr As String
    Dim dialogX As Integer
    Dim dialogY As Integer
    Private Shared resManager As VestLocalization.ResManager

    Private LocOffsetX As Integer
    Private LocOffsetY As Integer

End Class
