namespace interop.ICApiIronCAD {
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    [ComImportAttribute()]
    [GuidAttribute("C845B20E-3212-4C84-8888-811BA45063EA")]
    public interface IZMathVector {
        [DispIdAttribute(1)]
        double X {
            [MethodImplAttribute(MethodImplOptions.InternalCall)]
            [DispIdAttribute(1)]
            get;
            [MethodImplAttribute(MethodImplOptions.InternalCall)]
            [param: In()]
            [DispIdAttribute(1)]
            set;
        }
        [DispIdAttribute(2)]
        double Y {
            [MethodImplAttribute(MethodImplOptions.InternalCall)]
            [DispIdAttribute(2)]
            get;
            [MethodImplAttribute(MethodImplOptions.InternalCall)]
            [param: In()]
            [DispIdAttribute(2)]
            set;
        }
        [DispIdAttribute(3)]
        double Z {
            [MethodImplAttribute(MethodImplOptions.InternalCall)]
            [DispIdAttribute(3)]
            get;
            [MethodImplAttribute(MethodImplOptions.InternalCall)]
            [param: In()]
            [DispIdAttribute(3)]
            set;
        }
    }
    
    [ComImportAttribute()]
    [GuidAttribute("40BC3948-C4AE-4869-95DB-84317E862681")]
    public interface IZMathPoint {
        [DispIdAttribute(1)]
        double Y {
            [MethodImplAttribute(MethodImplOptions.InternalCall)]
            [DispIdAttribute(1)]
            get;
            [MethodImplAttribute(MethodImplOptions.InternalCall)]
            [param: In()]
            [DispIdAttribute(1)]
            set;
        }
        [DispIdAttribute(2)]
        double Z {
            [MethodImplAttribute(MethodImplOptions.InternalCall)]
            [DispIdAttribute(2)]
            get;
            [MethodImplAttribute(MethodImplOptions.InternalCall)]
            [param: In()]
            [DispIdAttribute(2)]
            set;
        }
        [DispIdAttribute(3)]
        double X {
            [MethodImplAttribute(MethodImplOptions.InternalCall)]
            [DispIdAttribute(3)]
            get;
            [MethodImplAttribute(MethodImplOptions.InternalCall)]
            [param: In()]
            [DispIdAttribute(3)]
            set;
        }
    }
    
    [ComImportAttribute()]
    [GuidAttribute("408F2326-F171-443B-A9EF-4AB250A2B1A8")]
    public interface IZDoc {
        [DispIdAttribute(5)]
        string Name {
            [MethodImplAttribute(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [DispIdAttribute(5)]
            get;
        }
    }
    
    [ComImportAttribute()]
    [GuidAttribute("63AC94CB-6F77-4640-8442-6891C61D006B")]
    public interface IZSceneDocProperty {
        [DispIdAttribute(1)]
        eZLengthUnit LengthUnit {
            [MethodImplAttribute(MethodImplOptions.InternalCall)]
            [DispIdAttribute(1)]
            get;
            [MethodImplAttribute(MethodImplOptions.InternalCall)]
            [param: In()]
            [DispIdAttribute(1)]
            set;
        }
        eZMassUnit MassUnit { get; }
        eZAngleUnit AngleUnit { get; }
    }
    
    [ComImportAttribute()]
    [GuidAttribute("69EF5583-A26D-4913-A2F6-DBFF73E1B8A3")]
    public interface IZElement {
        [DispIdAttribute(1)]
        eZElementType Type {
            [MethodImplAttribute(MethodImplOptions.InternalCall)]
            [DispIdAttribute(1)]
            get;
        }
        [DispIdAttribute(3)]
        string Name {
            [MethodImplAttribute(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [DispIdAttribute(3)]
            get;
            [MethodImplAttribute(MethodImplOptions.InternalCall)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            [DispIdAttribute(3)]
            set;
        }
        [DispIdAttribute(4)]
        IZDoc OwningDoc {
            [MethodImplAttribute(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [DispIdAttribute(4)]
            get;
        }
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispIdAttribute(5)]
        IZElement GetParent();
        [DispIdAttribute(16)]
        IZBaseApp Application {
            [MethodImplAttribute(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [DispIdAttribute(16)]
            get;
        }
    }
    
    [ComImportAttribute()]
    [GuidAttribute("F20F2411-05C4-4CA6-B2B4-5DB29531EDD7")]
    public interface IZPart {
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispIdAttribute(2)]
        ZBody GetBody([In()] bool vbForceLoad);
        [DispIdAttribute(13)]
        string BOMPartNumber {
            [MethodImplAttribute(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [DispIdAttribute(13)]
            get;
            [MethodImplAttribute(MethodImplOptions.InternalCall)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            [DispIdAttribute(13)]
            set;
        }
        [DispIdAttribute(14)]
        string BOMDescription {
            [MethodImplAttribute(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [DispIdAttribute(14)]
            get;
            [MethodImplAttribute(MethodImplOptions.InternalCall)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            [DispIdAttribute(14)]
            set;
        }
        bool ThreadedHolesSuppressed { get; set; }
    }
    
    [ComImportAttribute()]
    [GuidAttribute("05667879-65CD-4417-AFB8-16E09A669D06")]
    public interface IZSheetMetalPart {
        [DispIdAttribute(4)]
        double Thickness {
            [MethodImplAttribute(MethodImplOptions.InternalCall)]
            [DispIdAttribute(4)]
            get;
        }
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(8)]
        void GetStockProperties([MarshalAs(UnmanagedType.BStr)] out string strName, [MarshalAs(UnmanagedType.BStr)] out string strCode, out double pfWeight, out int plGauge, out double pdThickness, out double pdKfactor, out double pdMinBendRadius);
        /// <summary>7 values a bend line: start and end point, then the bend angle in degrees.</summary>
        [return: MarshalAs(UnmanagedType.Struct)]
        object GetBendLines();
    }
    
    /// <summary>
    /// An extrude feature defined by a profile
    /// </summary>
    [ComImportAttribute()]
    [GuidAttribute("FF3496FC-7AD7-4F55-8CF2-2AC0DD6B83B9")]
    public interface IZExtrudeFeature {
        [DispIdAttribute(3)]
        IZProfile CrossSection {
            [MethodImplAttribute(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [DispIdAttribute(3)]
            get;
        }
    }
    
    [ComImportAttribute()]
    [GuidAttribute("76882D59-FBB5-466F-9E3E-AE811DBD07EA")]
    public interface IZSpinFeature {
        [DispIdAttribute(4)]
        IZProfile CrossSection {
            [MethodImplAttribute(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [DispIdAttribute(4)]
            get;
        }
    }
    
    [ComImportAttribute()]
    [GuidAttribute("33766D23-93A4-42FD-883D-4459706C177C")]
    public interface IZEdgeCurve {
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1)]
        void Evaluate([In()] double dPara, [Optional()] [MarshalAs(UnmanagedType.Interface)] out ZMathPoint ppiPoint, [Optional()] [MarshalAs(UnmanagedType.Interface)] out ZMathVector ppiFirstDerivative, [Optional()] [MarshalAs(UnmanagedType.Interface)] out ZMathVector ppiSecondDerivative);
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(2)]
        void GetParameterRange(out double pdStartPara, out double pdEndPara);
    }
    
    /// <summary>
    /// Base representation of a 2D profile. It can be the cross section of a revolve feature or extrusion feature.
    /// </summary>
    [ComImportAttribute()]
    [GuidAttribute("3B871882-DD19-48EE-93EA-5945381B3D5F")]
    public interface IZProfile {
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(3)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object GetCurveIds();
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(19)]
        eZCurve2DType GetCurveType([In()] int lCrvId);
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(26)]
        void GetLineData([In()] int lCrvId, [MarshalAs(UnmanagedType.Struct)] out object pvarStartPt, [MarshalAs(UnmanagedType.Struct)] out object pvarEndPt);
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(27)]
        void GetArcData([In()] int lCrvId, [MarshalAs(UnmanagedType.Struct)] out object pvarCenterPt, out double pdRadius, out double pdStartAngle, out double pdEndAngle);
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(30)]
        void EvaluateCurve([In()] int lCrvId, [In()] double dPara, [MarshalAs(UnmanagedType.Struct)] out object pvarPoint, [MarshalAs(UnmanagedType.Struct)] out object pvarDirection);
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(37)]
        void GetCircleData([In()] int lCrvId, [MarshalAs(UnmanagedType.Struct)] out object pvarCenterPt, out double pdRadius);
    }
    
    [ComImportAttribute()]
    [GuidAttribute("679C73AB-CF2B-48A0-B9D7-F50D8B0229D9")]
    public interface IZSceneDocUtility {
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispIdAttribute(2)]
        IZElement GetElementById([In()] int lId);
    }
    
    [ComImportAttribute()]
    [GuidAttribute("97DF72DC-6916-4C58-AF9D-0B927534818C")]
    public interface IZPartProperty {
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(5)]
        void GetMaterialName([MarshalAs(UnmanagedType.BStr)] out string pbstrName, out bool pvbUseByOnlyThisPart);
    }
    
    [ComImportAttribute()]
    [GuidAttribute("75DCDA23-5D9E-4D01-8049-2CFC7A1D40F9")]
    public interface IZSceneElement {
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispIdAttribute(2)]
        ZMathMatrix GetTransformToGlobal();
    }
    
    /// <summary>Curve Types in 3D space</summary>
    public enum eZCurve3DType {
        
        Z_CURVE3D_NOT_SUPPORTED = 0,
        
        Z_CURVE3D_LINE = 1,
        
        Z_CURVE3D_CIRCLE = 2,
        
        Z_CURVE3D_ARC = 3,
        
        Z_CURVE3D_ELLIPSE = 4,
        
        Z_CURVE3D_ELLIPTICALARC = 5,
        
        Z_CURVE3D_INTERPOLATION_SPLINE = 6,
        
        Z_CURVE3D_BSPLINE = 7,
        
        Z_CURVE3D_FILLET = 8,
    }
    
    /// <summary>Supported curve types in 2D space</summary>
    public enum eZCurve2DType {
        
        Z_CURVE2D_NOT_SUPPORTED = 0,
        
        Z_CURVE2D_LINE = 1,
        
        Z_CURVE2D_CIRCLE = 2,
        
        Z_CURVE2D_ARC = 3,
        
        Z_CURVE2D_ELLIPSE = 4,
        
        Z_CURVE2D_ELLIPTICALARC = 5,
        
        Z_CURVE2D_INTERPOLATION_SPLINE = 6,
        
        Z_CURVE2D_BSPLINE = 7,
        
        Z_CURVE2D_BEZIER = 8,
        
        Z_CURVE2D_FILLET = 9,
        
        Z_CURVE2D_POLYLINE = 10,
        
        Z_CURVE2D_POINT = 11,
    }
    
    /// <summary>
    /// Defines the various element types; basically one for each node type that can
    /// exist an entity tree.
    /// </summary>
    public enum eZElementType {
        
        Z_ELEMENT_UNKNOWN = 0,
        
        Z_ELEMENT_PART = 1,
        
        Z_ELEMENT_ASSEMBLY = 2,
        
        Z_ELEMENT_FEATURE_COMPOUND = 3,
        
        Z_ELEMENT_FEATURE_EXTRUDE = 4,
        
        Z_ELEMENT_FEATURE_SWEEP = 5,
        
        Z_ELEMENT_FEATURE_SPIN = 6,
        
        Z_ELEMENT_FEATURE_LOFT = 7,
        
        Z_ELEMENT_FEATURE_BLEND = 8,
        
        Z_ELEMENT_FEATURE_CHAMFER = 9,
        
        Z_ELEMENT_FEATURE_BREP = 10,
        
        Z_ELEMENT_FEATURE_SHELL = 11,
        
        Z_ELEMENT_FEATURE_RULE_SURFACE = 12,
        
        Z_ELEMENT_FEATURE_EDGE_SURFACE = 13,
        
        Z_ELEMENT_FEATURE_MESH_SURFACE = 14,
        
        Z_ELEMENT_FEATURE_SPIN_SURFACE = 15,
        
        Z_ELEMENT_FEATURE_LOFT_SURFACE = 16,
        
        Z_ELEMENT_FEATURE_SWEEP_SURFACE = 17,
        
        Z_ELEMENT_WIRE = 18,
        
        Z_ELEMENT_PROFILE = 19,
        
        Z_ELEMENT_SHEETMETAL_PART = 20,
        
        Z_ELEMENT_SHEETMETAL_STOCK = 21,
        
        Z_ELEMENT_SHEETMETAL_BEND = 22,
        
        Z_ELEMENT_TECHDWG_VIEW = 23,
        
        Z_ELEMENT_TECHDWG_BOM = 24,
        
        Z_ELEMENT_FACET_PART = 25,
        
        Z_ELEMENT_FEATURE_FILLET_SURFACE = 26,
        
        Z_ELEMENT_FEATURE_EXTEND_SURFACE = 27,
        
        Z_ELEMENT_WIRE_PART = 28,
        
        Z_ELEMENT_PROFILE_PART = 29,
        
        Z_ELEMENT_SHEETMETAL_PUNCH = 30,
        
        Z_ELEMENT_SHEETMETAL_FORM = 31,
        
        Z_ELEMENT_PATTERN = 32,
        
        Z_ELEMENT_FEATURE_PATCH_SURFACE = 33,
        
        Z_ELEMENT_FEATURE_FACE_BLEND = 34,
        
        Z_ELEMENT_FEATURE_DRAFT = 35,
        
        Z_ELEMENT_FEATURE_SPLIT = 36,
        
        Z_ELEMENT_TECHDWG_TEXT = 37,
        
        Z_ELEMENT_SECTION_TOOL = 38,
        
        Z_ELEMENT_ASSEMBLY_FEAT_CONTAINER = 39,
        
        Z_ELEMENT_3DPROCESSMODEL = 40,
        
        Z_ELEMENT_SHEETMETAL_CURVESTOCK = 41,
        
        Z_ELEMENT_SHEETMETAL_CONIC = 42,
        
        Z_ELEMENT_SHEETMETAL_LOFT = 43,
        
        Z_ELEMENT_FEATURE_PATTERN = 44,
        
        Z_ELEMENT_TECHDWG_TABLE = 45,
        
        Z_ELEMENT_TECHDWG_REVISION_TBL = 46,
        
        Z_ELEMENT_TECHDWG_REVISION_TAG = 47,
        
        Z_ELEMENT_REFERENCE_2D_IMPORT = 48,
    }
    public enum eZLengthUnit {
        
        Z_MILLERMETER = 0,
        
        Z_CENTIMETER = 1,
        
        Z_METER = 2,
        
        Z_INCH = 3,
        
        Z_FOOT = 4,
        
        Z_YARD = 5,
        zLengthUnit_Millimeters = 0, zLengthUnit_Centimeters = 1, zLengthUnit_Meters = 2,
        zLengthUnit_Inches = 3, zLengthUnit_Feet = 4, zLengthUnit_Yards = 5,
    }
    
    /// <summary>Analytic types of surfaces supported</summary>
    public enum eZSurfaceType {
        
        Z_SURFACE_NOT_SUPPORTED = 0,
        
        Z_SURFACE_PLANE = 1,
        
        Z_SURFACE_CYLINDER = 2,
        
        Z_SURFACE_CONE = 3,
        
        Z_SURFACE_ELLIPSE_CYL = 4,
        
        Z_SURFACE_SPHERE = 6,
        
        Z_SURFACE_TORUS = 7,
        
        Z_SURFACE_SPLINE = 8,
    }
}
