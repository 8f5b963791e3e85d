' Provides two helpers for IronCAD automation: a wrapper that presents a raw window handle as a
' Windows Forms owner window, and a unit converter tied to an IronCAD scene document. The
' converter reads the scene's length, angle and mass units through its property interface. Values
' are first brought to meters, radians, kilograms, square meters or cubic meters, then scaled into
' the requested or scene unit. A scene passed to a method takes precedence over the one stored in
' the instance; the stored one is only a fallback.
Imports interop.ICApiIronCAD
Imports WW.Math
Imports WW.Math.Point
Imports WW.Cad.Model
Imports WW.Cad.Model.Entities
Imports WW.Cad.IO
Imports WW.Cad.Drawing
Imports CxICAOCommon.UI
Imports CxICAOCommon.General
Imports CxICAOCommon
Imports System.Runtime.InteropServices

Namespace BelmeTia

''' <summary>
''' Lets a native handle, such as an IronCAD main window, be passed wherever Windows Forms expects
''' an IWin32Window, for example as a dialog owner.
''' </summary>
Public Class Win32HWNDWrapper
    Implements System.Windows.Forms.IWin32Window

    ''' <summary>
    ''' Kept exactly as given to the constructor; it is never validated or released here.
    ''' </summary>
    Private _hwnd As IntPtr

    Public Sub New(ByVal Handle As IntPtr)
        Me._hwnd = Handle
    End Sub

    Public ReadOnly Property Handle() As IntPtr Implements _
    System.Windows.Forms.IWin32Window.Handle

        Get
            Return _hwnd
        End Get

    End Property

End Class

''' <summary>
''' Converts lengths and angles between fixed units and the scene's current units, and converts
''' mass, area and volume from base SI units into the scene's units.
''' </summary>
Public Class GARSAVIKUnits

#Region "Declares"
    ''' <summary>
    ''' CalcConvertUnits matches on these numbers. Values 1 to 6 are fixed lengths, 7 is the scene's
    ''' length unit, 8 is the scene's angle unit, 9 and 10 are fixed angles, and 11 and 12 are base
    ''' meters and radians.
    ''' </summary>
    Public Enum ICUnit
        UNIT_MILLIMETERS = 1
        UNIT_CENTIMETERS = 2
        UNIT_METERS = 3
        UNIT_INCHES = 4
        UNIT_FEET = 5
        UNIT_YARDS = 6

        UNIT_PAGEUNITS = 7

        UNIT_PAGEANGLEUNITS = 8
        UNIT_DEGREES = 9
        UNIT_RADIANS = 10

        UNIT_SYSTEM_LENGTH_UNITS = 11
        UNIT_SYSTEM_ANGLE_UNITS = 12

        UNIT_SYSTEM_AREA_UNITS = 13
    End Enum

    ''' <summary>
    ''' Meters per unit, so multiplying by one of these gives meters and dividing by it leaves
    ''' meters. Example: 0.3048 m per foot.
    ''' </summary>
    Public Const SCALE_MM As Double = 0.001
    Public Const SCALE_CM As Double = 0.01
    Public Const SCALE_M As Short = 1
    Public Const SCALE_IN As Double = 0.025400000000000002
    Public Const SCALE_FT As Double = 0.3048
    Public Const SCALE_YD As Double = 0.9144
    ''' <summary>
    ''' Cubic meters per cubic millimeter and per cubic inch.
    ''' </summary>
    Public Const SCALE_MM3 As Double = 0.000000001
    Public Const SCALE_INC3 As Double = 0.00016387064

    ''' <summary>
    ''' Radians per degree (pi/180).
    ''' </summary>
    Public Const SCALE_DEG As Double = 0.017453292519943295
    Public Const SCALE_RAD As Short = 1

    ''' <summary>
    ''' System units are the base meters and radians, so their scale is 1.
    ''' </summary>
    Public Const SCALE_SYS_LENGTH As Short = 1
    Public Const SCALE_SYS_ANGLE As Short = 1

    ''' <summary>
    ''' Fallback scene used whenever a method receives Nothing for its scene argument.
    ''' </summary>
    Private m_cIZSceneDoc As IZSceneDoc

    '  Local IronCAD Scene
#End Region

    ''' <summary>
    ''' Leaves the stored scene Nothing, so callers must either set SceneDoc or pass a scene to
    ''' every method. Otherwise reading the unit properties fails with a null reference.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal cIZElm As IZElement)
        MyBase.New()
        ' Stores the document that owns the element, so later conversions follow that scene's
        ' units.
        m_cIZSceneDoc = cIZElm.OwningDoc
    End Sub

    Public Sub New(ByVal cIZDoc As IZSceneDoc)
        MyBase.New()
        m_cIZSceneDoc = cIZDoc
    End Sub

    ''' <summary>
    ''' Takes Object and assigns it to the IZSceneDoc field with a late-bound conversion, so a value
    ''' that is not a scene document fails at assignment.
    ''' </summary>
    Public WriteOnly Property SceneDoc() As Object
        Set(ByVal Value As Object)
            m_cIZSceneDoc = Value
        End Set
    End Property

    ''' <summary>
    ''' Picks the scene to use and delegates to CalcConvertUnits. The ICUnit arguments widen to the
    ''' Integer parameters there.
    ''' </summary>
    Public Function ConvertUnits(ByVal cIZDocScene As IZSceneDoc, ByVal dblValue As Double, ByVal lngFromUnits As ICUnit, ByVal lngToUnits As ICUnit) As Double
        Dim cDoc As IZSceneDoc
        Dim dblConvert As Double

        If cIZDocScene Is Nothing Then
            cDoc = m_cIZSceneDoc
        Else
            cDoc = cIZDocScene
        End If

        dblConvert = CalcConvertUnits(cDoc, dblValue, lngFromUnits, lngToUnits)

        ConvertUnits = dblConvert
    End Function

    ''' <summary>
    ''' Input is kilograms, since the kg case returns it unchanged. Example: 1.5 kg in a gram scene
    ''' gives 1.5 * 1000 = 1500. A mass unit with no Case returns 0.
    ''' </summary>
    Public Function ConvertWeightToSceneUnits(ByVal cIZDocScene As IZSceneDoc, ByVal dblValue As Double) As Double
        Dim cDoc As IZSceneDoc
        Dim cDocProp As IZSceneDocProperty
        Dim dblConvert As Double

        If cIZDocScene Is Nothing Then
            cDoc = m_cIZSceneDoc
        Else
            cDoc = cIZDocScene
        End If

        ' Views the same scene object through its property interface to read the unit settings.
        cDocProp = cDoc

        Select Case cDocProp.MassUnit

            Case eZMassUnit.zMassUnit_g
                dblConvert = dblValue * 1000

            Case eZMassUnit.zMassUnit_kg
                dblConvert = dblValue

            Case eZMassUnit.zMassUnit_oz
                dblConvert = dblValue * 35.274

            Case eZMassUnit.zMassUnit_lb
                dblConvert = dblValue * 2.2046

        End Select

        ConvertWeightToSceneUnits = dblConvert
    End Function

    ''' <summary>
    ''' Input is square meters; each factor is square units per m². Example: 2 m² in an inch scene
    ''' gives 2 * 1550 = 3100 in².
    ''' </summary>
    Public Function ConvertAreaToSceneUnits(ByVal cIZDocScene As IZSceneDoc, ByVal dblValue As Double) As Double
        Dim cDoc As IZSceneDoc
        Dim cDocProp As IZSceneDocProperty
        Dim dblConvert As Double

        If cIZDocScene Is Nothing Then
            cDoc = m_cIZSceneDoc
        Else
            cDoc = cIZDocScene
        End If

        cDocProp = cDoc
        Select Case cDocProp.LengthUnit

            Case eZLengthUnit.zLengthUnit_Centimeters
                dblConvert = dblValue * 10000

            Case eZLengthUnit.zLengthUnit_Feet
                dblConvert = dblValue * 10.764

            Case eZLengthUnit.zLengthUnit_Inches
                dblConvert = dblValue * 1550

            Case eZLengthUnit.zLengthUnit_Meters
                dblConvert = dblValue

            Case eZLengthUnit.zLengthUnit_Millimeters
                dblConvert = dblValue * 1000000

            Case eZLengthUnit.zLengthUnit_Yards
                dblConvert = dblValue * 1.196

        End Select

        ConvertAreaToSceneUnits = dblConvert
    End Function

    ''' <summary>
    ''' Input is cubic meters; each factor is cubic units per m³. Example: 0.001 m³ in a millimeter
    ''' scene gives 0.001 * 1000000000 = 1000000 mm³.
    ''' </summary>
    Public Function ConvertVolumeToSceneUnits(ByVal cIZDocScene As IZSceneDoc, ByVal dblValue As Double) As Double
        Dim cDoc As IZSceneDoc
        Dim cDocProp As IZSceneDocProperty
        Dim dblConvert As Double

        If cIZDocScene Is Nothing Then
            cDoc = m_cIZSceneDoc
        Else
            cDoc = cIZDocScene
        End If

        cDocProp = cDoc
        Select Case cDocProp.LengthUnit

            Case eZLengthUnit.zLengthUnit_Centimeters
                dblConvert = dblValue * 1000000

            Case eZLengthUnit.zLengthUnit_Feet
                dblConvert = dblValue * 35.315

            Case eZLengthUnit.zLengthUnit_Inches
                dblConvert = dblValue * 61024

            Case eZLengthUnit.zLengthUnit_Meters
                dblConvert = dblValue

            Case eZLengthUnit.zLengthUnit_Millimeters
                dblConvert = dblValue * 1000000000

            Case eZLengthUnit.zLengthUnit_Yards
                dblConvert = dblValue * 1.308

        End Select

        ConvertVolumeToSceneUnits = dblConvert
    End Function

    ''' <summary>
    ''' Returns the cube label that matches the factor ConvertVolumeToSceneUnits applies for the
    ''' same scene, or an empty string for an unlisted length unit.
    ''' </summary>
    Public Function GetCurrentVolumeUnit(ByVal cIZDocScene As IZSceneDoc) As String
        Dim cDoc As IZSceneDoc
        Dim cDocProp As IZSceneDocProperty
        Dim strUnit As String = ""

        If cIZDocScene Is Nothing Then
            cDoc = m_cIZSceneDoc
        Else
            cDoc = cIZDocScene
        End If

        cDocProp = cDoc
        Select Case cDocProp.LengthUnit

            Case eZLengthUnit.zLengthUnit_Centimeters
                strUnit = "cm³"

            Case eZLengthUnit.zLengthUnit_Feet
                strUnit = "ft³"

            Case eZLengthUnit.zLengthUnit_Inches
                strUnit = "inc³"

            Case eZLengthUnit.zLengthUnit_Meters
                strUnit = "m³"

            Case eZLengthUnit.zLengthUnit_Millimeters
                strUnit = "mm³"

            Case eZLengthUnit.zLengthUnit_Yards
                strUnit = "yd³"

        End Select

        GetCurrentVolumeUnit = strUnit
    End Function

    ''' <summary>
    ''' Returns the label that matches ConvertWeightToSceneUnits for the same scene, or an empty
    ''' string for an unlisted mass unit.
    ''' </summary>
    Public Function GetCurrentWeightUnit(ByVal cIZDocScene As IZSceneDoc) As String
        Dim cDoc As IZSceneDoc
        Dim cDocProp As IZSceneDocProperty
        Dim strUnit As String = ""

        If cIZDocScene Is Nothing Then
            cDoc = m_cIZSceneDoc
        Else
            cDoc = cIZDocScene
        End If

        cDocProp = cDoc
        Select Case cDocProp.MassUnit

            Case eZMassUnit.zMassUnit_g
                strUnit = "g"

            Case eZMassUnit.zMassUnit_kg
                strUnit = "kg"

            Case eZMassUnit.zMassUnit_oz
                strUnit = "oz"

            Case eZMassUnit.zMassUnit_lb
                strUnit = "lb"

        End Select

        GetCurrentWeightUnit = strUnit
    End Function

    ''' <summary>
    ''' Works in two stages: the source value is scaled into meters or radians, then divided by the
    ''' target unit's scale. Length results come from dblFromScale and angle results from
    ''' dblScaleAngle, so the source and target must belong to the same family. Otherwise the
    ''' intermediate stays 0 and the result is 0.
    ''' </summary>
    Private Function CalcConvertUnits(ByVal cIZDocScene As IZSceneDoc, ByVal dblValue As Double, ByVal lngFromUnits As Integer, ByVal lngToUnits As Integer) As Double
        Dim dblConvert As Double = 0
        Dim dblScaleAngle As Double = 0
        Dim dblFromScale As Double = 0
        Dim dblSystemScale As Double
        Dim dblSystemAngle As Double
        Dim cDocProp As IZSceneDocProperty

        cDocProp = cIZDocScene

        ' Meters per scene length unit, used only for UNIT_PAGEUNITS. Example: a centimeter scene
        ' gives 0.01, so 5 page units to millimeters is 5 * 0.01 = 0.05 m, then 0.05 / 0.001 = 50.
        Select Case cDocProp.LengthUnit
            Case eZLengthUnit.zLengthUnit_Centimeters
                dblSystemScale = SCALE_CM
            Case eZLengthUnit.zLengthUnit_Feet
                dblSystemScale = SCALE_FT
            Case eZLengthUnit.zLengthUnit_Inches
                dblSystemScale = SCALE_IN
            Case eZLengthUnit.zLengthUnit_Meters
                dblSystemScale = SCALE_M
            Case eZLengthUnit.zLengthUnit_Millimeters
                dblSystemScale = SCALE_MM
            Case eZLengthUnit.zLengthUnit_Yards
                dblSystemScale = SCALE_YD
        End Select

        ' Radians per scene angle unit, used only for UNIT_PAGEANGLEUNITS.
        Select Case cDocProp.AngleUnit
            Case eZAngleUnit.zAngleUnit_Degree
                dblSystemAngle = SCALE_DEG
            Case eZAngleUnit.zAngleUnit_Radian
                dblSystemAngle = SCALE_RAD
        End Select

        ' First stage: convert to base units. A unit with no Case here, such as
        ' UNIT_SYSTEM_AREA_UNITS, leaves both intermediates at 0.
        Select Case lngFromUnits
            Case Is = ICUnit.UNIT_MILLIMETERS
                dblFromScale = dblValue * SCALE_MM
            Case Is = ICUnit.UNIT_CENTIMETERS
                dblFromScale = dblValue * SCALE_CM
            Case Is = ICUnit.UNIT_METERS
                dblFromScale = dblValue * SCALE_M
            Case Is = ICUnit.UNIT_INCHES
                dblFromScale = dblValue * SCALE_IN
            Case Is = ICUnit.UNIT_FEET
                dblFromScale = dblValue * SCALE_FT
            Case Is = ICUnit.UNIT_YARDS
                dblFromScale = dblValue * SCALE_YD
            Case Is = ICUnit.UNIT_PAGEUNITS
                dblFromScale = dblValue * dblSystemScale
            Case Is = ICUnit.UNIT_SYSTEM_LENGTH_UNITS
                dblFromScale = dblValue * SCALE_SYS_LENGTH

            Case Is = ICUnit.UNIT_PAGEANGLEUNITS
                dblScaleAngle = dblValue * dblSystemAngle
            Case Is = ICUnit.UNIT_DEGREES
                dblScaleAngle = dblValue * SCALE_DEG
            Case Is = ICUnit.UNIT_RADIANS
                dblScaleAngle = dblValue * SCALE_RAD
            Case Is = ICUnit.UNIT_SYSTEM_ANGLE_UNITS
                dblScaleAngle = dblValue * SCALE_SYS_ANGLE

        End Select

        ' Second stage: divide out the target scale. Example: 25.4 mm to inches gives 25.4 * 0.001
        ' = 0.0254 m, and 0.0254 / 0.0254 = 1.
        Select Case lngToUnits
            Case Is = ICUnit.UNIT_MILLIMETERS
                dblConvert = dblFromScale / SCALE_MM
            Case Is = ICUnit.UNIT_CENTIMETERS
                dblConvert = dblFromScale / SCALE_CM
            Case Is = ICUnit.UNIT_METERS
                dblConvert = dblFromScale / SCALE_M
            Case Is = ICUnit.UNIT_INCHES
                dblConvert = dblFromScale / SCALE_IN
            Case Is = ICUnit.UNIT_FEET
                dblConvert = dblFromScale / SCALE_FT
            Case Is = ICUnit.UNIT_YARDS
                dblConvert = dblFromScale / SCALE_YD
            Case Is = ICUnit.UNIT_PAGEUNITS
                dblConvert = dblFromScale / dblSystemScale
            Case Is = ICUnit.UNIT_SYSTEM_LENGTH_UNITS
                dblConvert = dblFromScale / SCALE_SYS_LENGTH

            ' Angle targets read only dblScaleAngle. Example: 90 degrees to radians gives 90 *
            ' SCALE_DEG ≈ 1.5708, and dividing by SCALE_RAD (1) leaves 1.5708.
            Case Is = ICUnit.UNIT_PAGEANGLEUNITS
                dblConvert = dblScaleAngle / dblSystemAngle
            Case Is = ICUnit.UNIT_DEGREES
                dblConvert = dblScaleAngle / SCALE_DEG
            Case Is = ICUnit.UNIT_RADIANS
                dblConvert = dblScaleAngle / SCALE_RAD
            Case Is = ICUnit.UNIT_SYSTEM_ANGLE_UNITS
                dblConvert = dblScaleAngle / SCALE_SYS_ANGLE

        End Select

        CalcConvertUnits = dblConvert
    End Function

End Class
End Namespace
