''' <summary>
''' Members start at 1, so an uninitialized AngleType variable holds 0, which matches no named
''' member.
''' </summary>
Public Enum AngleType
    eCourseAngle = 1
    eDeflectionAngle = 2
    eBearing = 3
    eUnknown = 4
End Enum
Public Enum SideType
    eLine = 1
    eTangentCurve = 2
    eChordCurve = 3
    eRadialCurve = 4
    eSideShot = 5
End Enum
''' <summary>
''' eNone is 0, so an unset eAdjustment variable defaults to eNone.
''' </summary>
Public Enum eAdjustment
    eNone = 0
    eCompas = 1
    eTransit = 2
    eCrandall = 3
    eScaleRotate = 4
    eResolveUnknowns = 5
    eLeastSquares = 6
End Enum
