// Stands in for the Office type library's enums (Microsoft.Office.Core) that the add-ins call; members as called.
namespace Microsoft.Office.Core
{
    /// <summary>
    /// A member without a number is one more than the member before it, as C# numbers them. An
    /// Office value missing here, as most of MsoPatternType's and MsoShadowType's are, still casts
    /// in by number but has no name.
    /// </summary>
    public enum MsoArrowheadStyle { msoArrowheadStyleMixed = -2, msoArrowheadNone = 1, msoArrowheadTriangle, msoArrowheadOpen, msoArrowheadStealth }
    public enum MsoAutoShapeType
    {
        msoShapeMixed = -2, msoShapeRectangle = 1, msoShapeTrapezoid = 3, msoShapeDiamond = 4, msoShapeRoundedRectangle = 5,
        msoShapeIsoscelesTriangle = 7, msoShapeOval = 9, msoShapeUpArrow = 35, msoShapeDownArrow = 36, msoShapeChevron = 52,
        msoShapeFlowchartMerge = 74, msoShape5pointStar = 92
    }
    public enum MsoBevelType { msoBevelTypeMixed = -2, msoBevelNone = 1, msoBevelRelaxedInset, msoBevelCircle }
    public enum MsoConnectorType { msoConnectorTypeMixed = -2, msoConnectorStraight = 1, msoConnectorElbow, msoConnectorCurve }
    public enum MsoCTPDockPosition { msoCTPDockPositionLeft, msoCTPDockPositionTop, msoCTPDockPositionRight, msoCTPDockPositionBottom, msoCTPDockPositionFloating }
    public enum MsoCTPDockPositionRestrict { msoCTPDockPositionRestrictNone, msoCTPDockPositionRestrictNoChange, msoCTPDockPositionRestrictNoHorizontal, msoCTPDockPositionRestrictNoVertical }
    public enum MsoDocProperties { msoPropertyTypeNumber = 1, msoPropertyTypeBoolean, msoPropertyTypeDate, msoPropertyTypeString, msoPropertyTypeFloat }
    public enum MsoFlipCmd { msoFlipHorizontal, msoFlipVertical }
    public enum MsoGradientStyle { msoGradientMixed = -2, msoGradientHorizontal = 1, msoGradientVertical }
    public enum MsoHorizontalAnchor { msoHorizontalAnchorMixed = -2, msoAnchorNone = 1, msoAnchorCenter }
    public enum MsoLineDashStyle { msoLineDashStyleMixed = -2, msoLineSolid = 1, msoLineSquareDot, msoLineRoundDot, msoLineDash }
    public enum MsoPatternType { msoPatternMixed = -2 }
    public enum MsoShadowType { msoShadowMixed = -2, msoShadow21 = 21 }
    public enum MsoShapeType { msoShapeTypeMixed = -2, msoAutoShape = 1, msoFreeform = 5, msoGroup = 6, msoLine = 9, msoTextBox = 17 }
    public enum MsoTextOrientation { msoTextOrientationMixed = -2, msoTextOrientationHorizontal = 1, msoTextOrientationUpward }
    public enum MsoVerticalAnchor { msoVerticalAnchorMixed = -2, msoAnchorTop = 1, msoAnchorTopBaseline, msoAnchorMiddle }
    public enum MsoZOrderCmd { msoBringToFront, msoSendToBack, msoBringForward, msoSendBackward }
    public enum RibbonControlSize { RibbonControlSizeRegular, RibbonControlSizeLarge }
}
