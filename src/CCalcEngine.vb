' Calculation Engine Interface class for the Si8000oem and Si9000oem
Option Strict On

Public Class CCalcEngine
    ''' <summary>
    ''' Holds one name and value pair for a geometry input. GenCalc_Lossless trims strParameter and
    ''' skips it when it is blank. Otherwise it maps the name to an engine field ID with case
    ''' ignored, so "w1" and " W1 " both reach the W1 field.
    ''' </summary>
    Public Structure BEMGenericCalculationInputParameterStructure
        Dim strParameter As String
        Dim dblParameterValue As Double
    End Structure

    ''' <summary>
    ''' Holds everything GenCalc_Lossless needs for one run. The structure number and calculation
    ''' mode become the first engine entries. The two strings are only shown in the progress dialog,
    ''' and the Boolean only decides whether a failure message box may appear.
    ''' </summary>
    Public Structure BEMGenericCalculationInputStructure
        Dim strStructureName As String
        ''' <summary>
        ''' Held as a Double and sent unchanged as the nIDnTRConfig value.
        ''' GenCalc_CoatedCoplanar_Parameter_Assignment later reads it back and compares it
        ''' numerically against the integer structure IDs, so 251.0 matches
        ''' COATEDCOPLANARWAVEGUIDEWITHLOWERGND1B_ID but a fractional 251.5 matches none.
        ''' </summary>
        Dim dblStructureNumber As Double
        ''' <summary>
        ''' Sent as the nIDnCalculateMode entry exactly as given. No check against the CALCULATE_*
        ''' constants is made before the engine call.
        ''' </summary>
        Dim dblCalculateMode As Double
        ''' <summary>
        ''' Shown as the dialog's parameters label while the engine runs; it plays no part in the
        ''' data sent to the engine.
        ''' </summary>
        Dim strProgressMessage As String
        ''' <summary>
        ''' Read only by BEMErrorHandler_GenCalc. A user-requested termination never shows a box,
        ''' whatever this flag holds.
        ''' </summary>
        Dim blnDisplayMessageOnError As Boolean
        ''' <summary>
        ''' Must be an allocated array, because GenCalc_Lossless walks it from 0 to UBound. Entries
        ''' are sent in array order, and names that repeat produce repeated entries rather than
        ''' replacing earlier ones.
        ''' </summary>
        Dim udtParameters() As BEMGenericCalculationInputParameterStructure
    End Structure

#Region " Dll Interface function declarations "
    ''' <summary>
    ''' The declarations below pass structures and buffers by reference, so the DLL reads and writes
    ''' them by memory layout. The field order and field types of the structures declared later in
    ''' this class must therefore stay exactly as they are.
    ''' </summary>
    Private Declare Sub CalcEngineBEMDLLQueryCalculationResult Lib "CalcEngineBEMDll.dll" (ByRef pRes As BEMCalcResultStructure)
    Private Declare Function CalcEngineBEMDLLIsCalculationModelAllowed Lib "CalcEngineBEMDll.dll" (ByVal pintCalculationConfigNumber As Integer, ByVal blnFrequencyDependantCalc As Boolean) As Boolean
    ''' <summary>
    ''' Polled by GenCalc_Lossless. Each call refreshes the progress structure passed by reference,
    ''' and the loop there ends only when this returns True.
    ''' </summary>
    Private Declare Function CalcEngineBEMDLLQueryCalculationFinished Lib "CalcEngineBEMDll.dll" (ByRef pBEMProgress As BEMCalcProgressStructure) As Boolean
    ''' <summary>
    ''' Reached only through BEMTerminateCalculation, which always passes False for bWait.
    ''' </summary>
    Private Declare Function CalcEngineBEMDLLTerminateCalculation Lib "CalcEngineBEMDll.dll" (ByVal bWait As Boolean) As Boolean
    ''' <summary>
    ''' Fills the error structure by reference. Both error handlers call it first, so nError is
    ''' current when they test it.
    ''' </summary>
    Private Declare Sub CalcEngineBEMDLLGetError Lib "CalcEngineBEMDll.dll" (ByRef pErr As BEMErrorStructure)
    ''' <summary>
    ''' The caller passes the first element of a byte array by reference, which gives the DLL the
    ''' start of the buffer, together with the largest size it may write.
    ''' </summary>
    Private Declare Sub CalcEngineBEMDLLGetErrorAsString Lib "CalcEngineBEMDll.dll" (ByRef pErr As BEMErrorStructure, ByRef pErrStr As Byte, ByVal nStrErrSizeMax As Integer)
    ''' <summary>
    ''' Receives the first element of the field array by reference plus a count. The array is read
    ''' from that element onward, so the count must equal the number of filled entries and exclude
    ''' the empty trailing slot.
    ''' </summary>
    Private Declare Function CalcEngineBEMDLLGC Lib "CalcEngineBEMDll.dll" (ByRef data As BEMGenCalcDataStructure, ByVal nGenCalcDataStructMax As Integer) As Boolean
    ''' <summary>
    ''' GenCalc_Lossless ignores this Boolean and judges success from bResultValid inside the
    ''' returned structure instead.
    ''' </summary>
    Private Declare Function CalcEngineBEMDLLQueryFrequencyExtendedCalculationResult Lib "CalcEngineBEMDll.dll" (ByRef pExRes As BEMCalcExtendedResultStructure) As Boolean
    ''' <summary>
    ''' BEMClaimFlexLicence passes its argument here unchanged.
    ''' </summary>
    Private Declare Function CalcEngineBEMDLLClaimFlexLicence Lib "CalcEngineBEMDll.dll" (ByVal nLicenceType As Integer) As Boolean
    Private Declare Function CalcEngineBEMDLLReleaseFlexLicence Lib "CalcEngineBEMDll.dll" () As Boolean
    Private Declare Function CalcEngineBEMDLLHasClaimedFlexLmLicence Lib "CalcEngineBEMDll.dll" () As Boolean
    Private Declare Function CalcEngineBEMDLLIsFlexDemoLicence Lib "CalcEngineBEMDll.dll" () As Boolean
#End Region

#Region " CalcEngine DLL related constants "
    ''' <summary>
    ''' Integer licence-type codes. No method in this class passes any of them; the caller chooses
    ''' the value given to BEMClaimFlexLicence.
    ''' </summary>
    Private Const CALC_ENGINE_LICENCE_NONE As Integer = 0
    Private Const CALC_ENGINE_LICENCE_SI8000 As Integer = 666
    Private Const CALC_ENGINE_LICENCE_SI8OEM As Integer = 2
    Private Const CALC_ENGINE_LICENCE_SI9000 As Integer = 777
    Private Const CALC_ENGINE_LICENCE_SI9OEM As Integer = 4
    Private Const CALC_ENGINE_LICENCE_MULTILINE_XTALK As Integer = 888

    ''' <summary>
    ''' Calculation-mode values declared as Double to match dblCalculateMode, which is where a
    ''' caller would place them.
    ''' </summary>
    Private Const CALCULATE_SINGLE_ENDED As Double = 0
    Private Const CALCULATE_ODD_MODE As Double = 1
    Private Const CALCULATE_EVEN_MODE As Double = 2
    ''' <summary>
    ''' Multiplying factors arranged as reciprocal pairs. For example, 50 times
    ''' IMPCONVERSION_ODDTODIFF gives 100, and 100 times IMPCONVERSION_DIFFTOODD returns 50. The
    ''' EVENTOCOMM and COMMTOEVEN pair works the same way with 0.5 and 2.
    ''' </summary>
    Private Const IMPCONVERSION_ODDTODIFF As Double = 2
    Private Const IMPCONVERSION_DIFFTOODD As Double = 0.5
    Private Const IMPCONVERSION_EVENTOCOMM As Double = 0.5
    Private Const IMPCONVERSION_COMMTOEVEN As Double = 2

    ''' <summary>
    ''' Error buffers are declared as bytErrStr(STRSIZEMAX). VB array bounds are inclusive, so that
    ''' gives 256 bytes (indexes 0 to 255), while only 255 is passed as the maximum size.
    ''' </summary>
    Private Const STRSIZEMAX As Integer = 255

    'BEM error match
    Private Const BEM_ERROR_NO_ERROR As Integer = 0
    ''' <summary>
    ''' This is the one error code the handlers test. A user-requested stop never raises a message
    ''' box, and GenCalc_Lossless reports it through blnGenCalcUserTermination instead.
    ''' </summary>
    Private Const BEM_ERROR_USER_REQUEST_TERMINATION As Integer = 100
    Private Const BEM_ERROR_MEMORY_ALLOCATION As Integer = 101
    Private Const BEM_ERROR_PARAMETER As Integer = 102
    Private Const BEM_ERROR_UNKNOWN_TRACK_CONFIGURATION As Integer = 103
    Private Const BEM_ERROR_ACCESS_DENIED As Integer = 104
    Private Const BEM_ERROR_SINGULAR_MATRIX_IN_ROW As Integer = 105
    Private Const BEM_ERROR_GOALSEEK As Integer = 110
    Private Const BEM_ERROR_PARAMETER_CALCULATION_MODE_ERROR As Integer = 114
    Private Const BEM_ERROR_SECURITY_ATTRIBUTE_MISSING As Integer = 115
    Private Const BEM_ERROR_SECURITY_NO_FLEX_LM_LICENCE As Integer = 116
    Private Const BEM_ERROR_SECURITY_WEB_LICENCE_INVALID As Integer = 117
    Private Const BEM_ERROR_LICENCE_AUTHENTICATION As Integer = 120

    '--------------------------------------------------------------------------------'
    'identifier codes for the different variables in a geometry
    Private Const nIDEmpty As Integer = 0
    ''' <summary>
    ''' Each value in a BEMGenCalcDataStructure is tagged with one of these IDs.
    ''' </summary>
    Private Const nIDnTRConfig As Integer = 1
    Private Const nIDnDimenesionUnits As Integer = 2
    Private Const nIDnCalcType As Integer = 3       'Note in DLL both CalcType and CalcModel share this ID
    Private Const nIDnCalculateMode As Integer = 10
    ' this is the DLL code for Calculation Mode
    '	#define SI7SENDEDCALCULATIONMODEL	0
    '	#define SI7SDIFFERENTIALCALCULATIONMODEL	1
    '	#define SI7SEVENMODECALCULATIONMODEL		2
    '	#define SI7SODDMODECALCULATIONMODEL			3
    Private Const nIDdSEED As Integer = 11
    ''' <summary>
    ''' GenCalc_Lossless sends this entry with value 0 and then polls
    ''' CalcEngineBEMDLLQueryCalculationFinished until it reports completion.
    ''' </summary>
    Private Const nIDnWaitForResult As Integer = 12
    Private Const nIDdRER As Integer = 21

    'Field ID Codes
    Private Const nIDdW2 As Integer = 120
    ''' <summary>
    ''' These geometry field IDs can be reached by name through GenCalc_ParameterToFieldID; for
    ''' example "W1" becomes 121 and "S1" becomes 123.
    ''' </summary>
    Private Const nIDdW1 As Integer = 121
    Private Const nIDdT1 As Integer = 122
    Private Const nIDdS1 As Integer = 123
    Private Const nIDdT2 As Integer = 124
    Private Const nIDdT3 As Integer = 125
    Private Const nIDdCGS1 As Integer = 140
    Private Const nIDdCGS2 As Integer = 141
    Private Const nIDdD1 As Integer = 200
    Private Const nIDdG2 As Integer = 201
    Private Const nIDdG1 As Integer = 202

    'Goalseek fields
    Private Const nGSIDdTargetZ As Integer = 301
    ''' <summary>
    ''' GenCalc_ParameterToFieldID maps no name to any goal-seek ID, so GenCalc_Lossless never sends
    ''' these fields.
    ''' </summary>
    Private Const nGSIDnMaxIterations As Integer = 302
    Private Const nGSIDdConvergenceAgreement As Integer = 303
    Private Const nGSIDnGoalseekFieldId As Integer = 304
    Private Const nGSIDdGoalFieldMaxValue As Integer = 305
    Private Const nGSIDdGoalFieldMinValue As Integer = 306
    Private Const nGSIDbMaintainCentreSeperation As Integer = 307
    Private Const nGSIDdTraceEtchFactor As Integer = 308
    Private Const nGSIDdFinalZ As Integer = 309
    Private Const nGSIDdTimeDelayPS As Integer = 310

    Private Const nGSIDdErEff As Integer = 311
    Private Const nGSIDdIndEff As Integer = 312
    Private Const nGSIDdCEff As Integer = 313

    'frequency dependent parameters
    Private Const nIDnFrequencyDistributionMethod As Integer = 605
    ''' <summary>
    ''' No name in GenCalc_ParameterToFieldID maps to these frequency-dependent IDs, so they cannot
    ''' be set through the generic parameter list.
    ''' </summary>
    Private Const nIDdConductorSurfaceFinishThickness As Integer = 606
    Private Const nIDdSurfaceFinishConductivity As Integer = 607
    Private Const nIDnSurfaceRoughnessModel As Integer = 608

    Private Const nIDdRmsSurfaceRoughness As Integer = 609
    Private Const nIDdRatioOfAreas As Integer = 610
    Private Const nIDdEffectiveBallRadius As Integer = 611
    Private Const nIDdNumberOfBallsInArea As Integer = 612
    Private Const nIDdAreaOfBallCount As Integer = 613

    Private Const nIDdMatteRz As Integer = 614
    Private Const nIDdDrumRz As Integer = 615

    'single frequency parameters
    Private Const nIDdLL As Integer = 570
    ''' <summary>
    ''' Of this group, TC, TAND, FMIN, FMAX and FSTEPS can be set by name, but LL and TR cannot.
    ''' FSTEPS is also appended with value 0 after all named parameters.
    ''' </summary>
    Private Const nIDdTR As Integer = 571
    Private Const nIDdTC As Integer = 600
    Private Const nIDdTAND As Integer = 601
    Private Const nIDdFMIN As Integer = 602
    Private Const nIDdFMAX As Integer = 603
    Private Const nIDnFSTEPS As Integer = 604

    '	these are the COplanar waveguide specific data codes
    Private Const nIDdH1 As Integer = 1000
    Private Const nIDdH2 As Integer = 1001
    Private Const nIDdH3 As Integer = 1002
    Private Const nIDdH4 As Integer = 1003

    Private Const nIDdER1 As Integer = 1100
    Private Const nIDdER2 As Integer = 1101
    Private Const nIDdER3 As Integer = 1102
    Private Const nIDdER4 As Integer = 1103

    Private Const nIDdO1 As Integer = 1300

    ''' <summary>
    ''' The numbers do not follow the names here (C2 is 1400 and C1 is 1401), so always use the
    ''' constants. C1, C3, CS1 and CS3 are read back by GenCalc_CoatedCoplanar_Parameter_Assignment
    ''' to derive extra C4 and CS4 entries.
    ''' </summary>
    Private Const nIDdC2 As Integer = 1400
    Private Const nIDdC1 As Integer = 1401
    Private Const nIDdC3 As Integer = 1402
    Private Const nIDdC4 As Integer = 1403
    Private Const nIDdCS2 As Integer = 1404
    Private Const nIDdCS1 As Integer = 1405
    Private Const nIDdCS3 As Integer = 1406
    Private Const nIDdCS4 As Integer = 1407
    Private Const nIDdCER As Integer = 1450
    Private Const nIDdCSER As Integer = 1452
    Private Const nIDdCoaxLowerWidth As Integer = 1500
    Private Const nIDdCoaxUpperWidth As Integer = 1510

    '--------------------------------------------------------------------------------'
    'identifier codes for the variables in a cross talk geometry
    Private Const nXTIDnStructureID As Integer = 1600
    ''' <summary>
    ''' No name in GenCalc_ParameterToFieldID maps to these IDs, so GenCalc_Lossless cannot send
    ''' them.
    ''' </summary>
    Private Const nXTIDnConductorCount As Integer = 1602
    Private Const nXTIDnSETRConfig As Integer = 1603
    Private Const nXTIDnDIFFTRConfig As Integer = 1604
    Private Const nXTIDdLineLength As Integer = 1605
    Private Const nXTIDdStructureSeperation As Integer = 1606
    Private Const nXTIDdVoltageLine0 As Integer = 1607
    Private Const nXTIDdVoltageLine1 As Integer = 1608
    Private Const nXTIDdVoltageLine2 As Integer = 1609
    Private Const nXTIDdVoltageLine3 As Integer = 1610
    Private Const nXTIDdVoltageLine4 As Integer = 1611
    Private Const nXTIDdVoltageLine5 As Integer = 1612
#End Region

#Region " Surface Roughness constants "

    ''' <summary>
    ''' Declared as Double, the type of a dData value. No method in this class references them.
    ''' </summary>
    Private Const CALC_ENGINE_SURFACE_ROUGHNESS_NONE As Double = 0
    Private Const CALC_ENGINE_SURFACE_ROUGHNESS_HAMMERSTAD As Double = 1
    Private Const CALC_ENGINE_SURFACE_ROUGHNESS_GROISSE As Double = 2
    Private Const CALC_ENGINE_SURFACE_ROUGHNESS_HURAY As Double = 3
    Private Const CALC_ENGINE_SURFACE_ROUGHNESS_CANNONBALL_HURAY As Double = 4

    Private Const nifKB As Integer = 560
    Private Const nifKF As Integer = 561
    Private Const nifFEXT As Integer = 562

#End Region

#Region " Structure identifiers "

    ''' <summary>
    ''' These are the values dblStructureNumber carries. GetStructureNameFromStructureNumber has a
    ''' case for most of them, and the coated coplanar step matches certain groups of them.
    ''' </summary>
    Private Const SURFACEMICROSTRIP1B_ID As Integer = 11
    Private Const SURFACEMICROSTRIP2B_ID As Integer = 12
    Private Const EMBEDDEDMICROSTRIP1B1A_ID As Integer = 22
    Private Const EMBEDDEDMICROSTRIP2B1A_ID As Integer = 23
    Private Const EMBEDDEDMICROSTRIP2B2A_ID As Integer = 24
    Private Const EMBEDDEDMICROSTRIP1B2A_ID As Integer = 25
    Private Const OFFSETSTRIPLINE1B1A_ID As Integer = 32
    Private Const OFFSETSTRIPLINE2B1A_ID As Integer = 33
    Private Const OFFSETSTRIPLINE2B2A_ID As Integer = 34
    Private Const OFFSETSTRIPLINE1B2A_ID As Integer = 35
    Private Const COATEDMICROSTRIP1B_ID As Integer = 51
    Private Const COATEDMICROSTRIP2B_ID As Integer = 52
    Private Const DUALCOATEDMICROSTRIP1B_ID As Integer = 55
    Private Const DUALCOATEDMICROSTRIP2B_ID As Integer = 56
    Private Const EMBEDDEDMICROSTRIP1E1B1A_ID As Integer = 64
    Private Const EMBEDDEDMICROSTRIP1E1B2A_ID As Integer = 65
    Private Const DIFFEDGECOUPLEDSURFACEMICROSTRIP1B_ID As Integer = 111
    Private Const DIFFEDGECOUPLEDSURFACEMICROSTRIP2B_ID As Integer = 112
    Private Const DIFFEDGECOUPLEDEMBEDDEDMICROSTRIP1B1A_ID As Integer = 122
    Private Const DIFFEDGECOUPLEDEMBEDDEDMICROSTRIP2B1A_ID As Integer = 123
    Private Const DIFFEDGECOUPLEDEMBEDDEDMICROSTRIP2B2A_ID As Integer = 124
    Private Const DIFFEDGECOUPLEDEMBEDDEDMICROSTRIP1B2A_ID As Integer = 125
    Private Const DIFFEDGECOUPLEDEMBEDDEDMICROSTRIP1B2A1R_ID As Integer = 127
    Private Const DIFFEDGECOUPLEDEMBEDDEDMICROSTRIP2B2A1R_ID As Integer = 194
    Private Const DIFFEDGECOUPLEDEMBEDDEDMICROSTRIP1B1A1R_ID As Integer = 128
    Private Const DIFFEDGECOUPLEDEMBEDDEDMICROSTRIP2B1A1R_ID As Integer = 129

    Private Const DIFFOFFSETSTRIPLINE1B1A_ID As Integer = 132
    Private Const DIFFOFFSETSTRIPLINE2B1A_ID As Integer = 133
    Private Const DIFFOFFSETSTRIPLINE2B2A_ID As Integer = 134
    Private Const DIFFOFFSETSTRIPLINE1B2A_ID As Integer = 135
    Private Const DIFFOFFSETSTRIPLINE1B1A1R_ID As Integer = 137
    Private Const DIFFOFFSETSTRIPLINE2B1A1R_ID As Integer = 138
    Private Const DIFFOFFSETSTRIPLINE1B2A1R_ID As Integer = 139
    Private Const DIFFEDGECOUPLEDCOATEDMICROSTRIP1B_ID As Integer = 151
    Private Const DIFFEDGECOUPLEDCOATEDMICROSTRIP2B_ID As Integer = 152
    Private Const DIFFEDGECOUPLEDDUALCOATEDMICROSTRIP1B_ID As Integer = 155
    Private Const DIFFEDGECOUPLEDDUALCOATEDMICROSTRIP2B_ID As Integer = 156
    Private Const DIFFEDGECOUPLEDEMBEDDEDMICROSTRIP1E1B1A_ID As Integer = 164
    Private Const DIFFEDGECOUPLEDEMBEDDEDMICROSTRIP1E1B2A_ID As Integer = 165
    Private Const SURFACECOPLANARWAVEGUIDEWITHLOWERGND1B_ID As Integer = 211
    Private Const SURFACECOPLANARWAVEGUIDEWITHLOWERGND2B_ID As Integer = 212
    Private Const EMBEDDEDCOPLANARWAVEGUIDEWITHLOWERGND1B1A_ID As Integer = 222
    Private Const EMBEDDEDCOPLANARWAVEGUIDEWITHLOWERGND2B1A_ID As Integer = 223
    Private Const OFFSETCOPLANARWAVEGUIDE1B1A_ID As Integer = 232
    Private Const OFFSETCOPLANARWAVEGUIDE2B1A_ID As Integer = 233
    Private Const OFFSETCOPLANARWAVEGUIDE1B2A_ID As Integer = 234
    Private Const OFFSETCOPLANARWAVEGUIDE2B2A_ID As Integer = 235
    Private Const COATEDCOPLANARWAVEGUIDEWITHLOWERGND1B_ID As Integer = 251
    Private Const COATEDCOPLANARWAVEGUIDEWITHLOWERGND2B_ID As Integer = 252
    Private Const DUALCOATEDCOPLANARWAVEGUIDEWITHLOWERGND1B_ID As Integer = 255
    Private Const DUALCOATEDCOPLANARWAVEGUIDEWITHLOWERGND2B_ID As Integer = 256
    Private Const DIFFSURFACECOPLANARWAVEGUIDEWITHLOWERGND1B_ID As Integer = 311
    Private Const DIFFSURFACECOPLANARWAVEGUIDEWITHLOWERGND2B_ID As Integer = 312
    Private Const DIFFEMBEDDEDCOPLANARWAVEGUIDEWITHLOWERGND1B1A_ID As Integer = 322
    Private Const DIFFEMBEDDEDCOPLANARWAVEGUIDEWITHLOWERGND2B1A_ID As Integer = 323
    Private Const DIFFOFFSETCOPLANARWAVEGUIDE1B1A_ID As Integer = 332
    Private Const DIFFOFFSETCOPLANARWAVEGUIDE2B1A_ID As Integer = 333
    Private Const DIFFOFFSETCOPLANARWAVEGUIDE1B2A_ID As Integer = 334
    Private Const DIFFOFFSETCOPLANARWAVEGUIDE2B2A_ID As Integer = 335
    Private Const DIFFCOATEDCOPLANARWAVEGUIDEWITHLOWERGND1B_ID As Integer = 351
    Private Const DIFFCOATEDCOPLANARWAVEGUIDEWITHLOWERGND2B_ID As Integer = 352
    Private Const DIFFDUALCOATEDCOPLANARWAVEGUIDEWITHLOWERGND1B_ID As Integer = 355
    Private Const DIFFDUALCOATEDCOPLANARWAVEGUIDEWITHLOWERGND2B_ID As Integer = 356
    Private Const SURFACECOPLANARSTRIPSWITHLOWERGND1B_ID As Integer = 411
    Private Const SURFACECOPLANARSTRIPSWITHLOWERGND2B_ID As Integer = 412
    Private Const EMBEDDEDCOPLANARSTRIPSWITHLOWERGND1B1A_ID As Integer = 422
    Private Const EMBEDDEDCOPLANARSTRIPSWITHLOWERGND2B1A_ID As Integer = 423
    Private Const OFFSETCOPLANARSTRIPS1B1A_ID As Integer = 432
    Private Const OFFSETCOPLANARSTRIPS2B1A_ID As Integer = 433
    Private Const OFFSETCOPLANARSTRIPS1B2A_ID As Integer = 434
    Private Const OFFSETCOPLANARSTRIPS2B2A_ID As Integer = 435
    Private Const COATEDCOPLANARSTRIPSWITHLOWERGND1B_ID As Integer = 451
    Private Const COATEDCOPLANARSTRIPSWITHLOWERGND2B_ID As Integer = 452
    Private Const DUALCOATEDCOPLANARSTRIPSWITHLOWERGND1B_ID As Integer = 455
    Private Const DUALCOATEDCOPLANARSTRIPSWITHLOWERGND2B_ID As Integer = 456
    Private Const DIFFSURFACECOPLANARSTRIPSWITHLOWERGND1B_ID As Integer = 511
    Private Const DIFFSURFACECOPLANARSTRIPSWITHLOWERGND2B_ID As Integer = 512
    Private Const DIFFEMBEDDEDCOPLANARSTRIPSWITHLOWERGND1B1A_ID As Integer = 522
    Private Const DIFFEMBEDDEDCOPLANARSTRIPSWITHLOWERGND2B1A_ID As Integer = 523
    Private Const DIFFOFFSETCOPLANARSTRIPS1B1A_ID As Integer = 532
    Private Const DIFFOFFSETCOPLANARSTRIPS2B1A_ID As Integer = 533
    Private Const DIFFOFFSETCOPLANARSTRIPS1B2A_ID As Integer = 534
    Private Const DIFFOFFSETCOPLANARSTRIPS2B2A_ID As Integer = 535
    Private Const DIFFCOATEDCOPLANARSTRIPSWITHLOWERGND1B_ID As Integer = 551
    Private Const DIFFCOATEDCOPLANARSTRIPSWITHLOWERGND2B_ID As Integer = 552
    Private Const DIFFDUALCOATEDCOPLANARSTRIPSWITHLOWERGND1B_ID As Integer = 555
    Private Const DIFFDUALCOATEDCOPLANARSTRIPSWITHLOWERGND2B_ID As Integer = 556
    Private Const SURFACECOPLANARWAVEGUIDE1B_ID As Integer = 611
    Private Const SURFACECOPLANARWAVEGUIDE2B_ID As Integer = 612
    Private Const EMBEDDEDCOPLANARWAVEGUIDE1B1A_ID As Integer = 622
    Private Const EMBEDDEDCOPLANARWAVEGUIDE2B1A_ID As Integer = 623
    Private Const COATEDCOPLANARWAVEGUIDE1B_ID As Integer = 651
    Private Const COATEDCOPLANARWAVEGUIDE2B_ID As Integer = 652
    Private Const DIFFSURFACECOPLANARWAVEGUIDE1B_ID As Integer = 711
    Private Const DIFFSURFACECOPLANARWAVEGUIDE2B_ID As Integer = 712
    Private Const DIFFEMBEDDEDCOPLANARWAVEGUIDE1B1A_ID As Integer = 722
    Private Const DIFFEMBEDDEDCOPLANARWAVEGUIDE2B1A_ID As Integer = 723
    Private Const DIFFCOATEDCOPLANARWAVEGUIDE1B_ID As Integer = 751
    Private Const DIFFCOATEDCOPLANARWAVEGUIDE2B_ID As Integer = 752
    Private Const SURFACECOPLANARSTRIPS1B_ID As Integer = 811
    Private Const SURFACECOPLANARSTRIPS2B_ID As Integer = 812
    Private Const EMBEDDEDCOPLANARSTRIPS1B1A_ID As Integer = 822
    Private Const EMBEDDEDCOPLANARSTRIPS2B1A_ID As Integer = 823
    Private Const COATEDCOPLANARSTRIPS1B_ID As Integer = 851
    Private Const COATEDCOPLANARSTRIPS2B_ID As Integer = 852
    Private Const DIFFSURFACECOPLANARSTRIPS1B_ID As Integer = 911
    Private Const DIFFSURFACECOPLANARSTRIPS2B_ID As Integer = 912
    Private Const DIFFEMBEDDEDCOPLANARSTRIPS1B1A_ID As Integer = 922
    Private Const DIFFEMBEDDEDCOPLANARSTRIPS2B1A_ID As Integer = 923
    Private Const DIFFCOATEDCOPLANARSTRIPS1B_ID As Integer = 951
    Private Const DIFFCOATEDCOPLANARSTRIPS2B_ID As Integer = 952

    Private Const DIFFEDGECOUPLEDSURFACEMICROSTRIPWITHOUTGND1B_ID As Integer = 1111
    Private Const DIFFEDGECOUPLEDSURFACEMICROSTRIPWITHOUTGND2B_ID As Integer = 1112
    Private Const DIFFEDGECOUPLEDEMBEDDEDMICROSTRIPWITHOUTGND1B1A_ID As Integer = 1122
    Private Const DIFFEDGECOUPLEDEMBEDDEDMICROSTRIPWITHOUTGND2B1A_ID As Integer = 1123
    Private Const DIFFEDGECOUPLEDEMBEDDEDMICROSTRIPWITHOUTGND1B2A_ID As Integer = 1125
    Private Const DIFFBROADSIDESTRIPLINE2S_ID As Integer = 1132
    Private Const DIFFBROADSIDESTRIPLINE3S_ID As Integer = 1133
    Private Const DIFFBROADSIDESTRIPLINE1E2S_ID As Integer = 1134
    Private Const DIFFBROADSIDESTRIPLINE1E3S_ID As Integer = 1135
    Private Const DIFFBROADSIDESTRIPLINEWITHOUTGND2S_ID As Integer = 1136
    Private Const DIFFEDGECOUPLEDCOATEDMICROSTRIPWITHOUTGND1B_ID As Integer = 1151
    Private Const DIFFEDGECOUPLEDCOATEDMICROSTRIPWITHOUTGND2B_ID As Integer = 1152
    Private Const MICROCOAXA1B1A_ID As Integer = 1512
    Private Const DIFFEDGECOUPLEDMICROCOAXA1B1A_ID As Integer = 1522

    Private Const EMBEDDEDCOPLANARWITHCUTOUTGROUND1B2A_ID As Integer = 8223
    Private Const OFFSETCOPLANARWITHCUTOUTGROUND2B1A_ID As Integer = 8233
    Private Const OFFSETCOPLANARWITHCUTOUTGROUND1B2A_ID As Integer = 8234
    Private Const OFFSETCOPLANARWITHCUTOUTGROUND2B2A_ID As Integer = 8235
    Private Const COATEDCOPLANARWITHCUTOUTGROUND2B_ID As Integer = 8252
    Private Const COATEDCOPLANARWITHCUTOUTGROUND3B_ID As Integer = 8253
    Private Const DIFFEMBEDDEDCOPLANARWITHCUTOUTGROUND1B2A_ID As Integer = 8323
    Private Const DIFFOFFSETCOPLANARWITHCUTOUTGROUND2B1A_ID As Integer = 8333
    Private Const DIFFOFFSETCOPLANARWITHCUTOUTGROUND1B2A_ID As Integer = 8334
    Private Const DIFFOFFSETCOPLANARWITHCUTOUTGROUND2B2A_ID As Integer = 8335
    Private Const DIFFCOATEDCOPLANARWITHCUTOUTGROUND2B_ID As Integer = 8352
    Private Const DIFFCOATEDCOPLANARWITHCUTOUTGROUND3B_ID As Integer = 8353

#End Region

    ''' <summary>
    ''' Refreshed on every poll of CalcEngineBEMDLLQueryCalculationFinished. GenCalc_Lossless copies
    ''' only the step and step maximum into the dialog; the goal-seek counters and previous values
    ''' arrive but are not displayed.
    ''' </summary>
    Public Structure BEMCalcProgressStructure
        Dim nCurrentCalculationStep As Integer
        Dim nCurrentCalculationStepMax As Integer
        Dim nCurrentGoalSeekIteration As Integer
        Dim nCurrentGoalSeekIterationMax As Integer
        Dim dPrevGoalValue As Double
        Dim dPrevImpedance As Double
    End Structure

    ''' <summary>
    ''' bResultValid decides whether GenCalc_Lossless treats the run as a success, and on success
    ''' the whole structure is copied to the caller. Because the DLL fills it by layout, the Boolean
    ''' field must keep its declared type and position.
    ''' </summary>
    Public Structure BEMCalcResultStructure
        Dim nTRConfig As Integer
        Dim nCalcMode As Integer
        Dim bResultValid As Boolean
        Dim nResultDimensionUnits As Integer
        Dim dImpedance As Double
        Dim dDelay As Double
        Dim dErEff As Double
        Dim dInductance As Double
        Dim dCer As Double
    End Structure

    ''' <summary>
    ''' Wraps the standard result together with a count and an unmanaged address for further
    ''' per-frequency data. GenCalc_Lossless sets the count to 0 and the address to IntPtr.Zero, so
    ''' only udtBEMStdCalcResult is read afterwards.
    ''' </summary>
    Public Structure BEMCalcExtendedResultStructure
        Dim udtBEMStdCalcResult As BEMCalcResultStructure
        Dim nBEMFreqExtendedResultStructArrMax As Integer
        Dim nudtBEMFreqExtendedResultStructureAddress As IntPtr
    End Structure

    ''' <summary>
    ''' nError is compared against the BEM_ERROR_* codes. BEMErrorHandler prints the four parameters
    ''' after the text, while BEMErrorHandler_GenCalc shows only the text.
    ''' </summary>
    Public Structure BEMErrorStructure
        Dim nError As Integer
        Dim nErrParam1 As Integer
        Dim nErrParam2 As Integer
        Dim dErrParam3 As Double
        Dim dErrParam4 As Double
    End Structure

    ''' <summary>
    ''' One tagged value. An array of these is the whole input to CalcEngineBEMDLLGC. A slot left at
    ''' its default has nFieldID 0, which equals nIDEmpty and is what the trailing unused slot
    ''' holds.
    ''' </summary>
    Public Structure BEMGenCalcDataStructure
        Dim nFieldID As Integer
        Dim dData As Double
    End Structure

	''' <summary>
	''' Passes the licence type straight to the DLL and returns its answer. No licence state is kept
	''' in this class.
	''' </summary>
	Public Function BEMClaimFlexLicence(ByVal intLicenceType As Integer) As Boolean
		Return CalcEngineBEMDLLClaimFlexLicence(intLicenceType)
	End Function
	''' <summary>
	''' Returns the DLL's result directly and keeps no state of its own.
	''' </summary>
	Public Function BEMReleaseFlexLicence() As Boolean
		Return CalcEngineBEMDLLReleaseFlexLicence
	End Function
	''' <summary>
	''' Fetches the engine's last error into the caller's structure (ByRef, so the caller sees the
	''' codes), then its text, and builds a message with the raw codes appended. Bytes 69,114,114
	''' with codes 102, 3, 0, 1.5 and 0 give "Err", a blank line, then "(102  3  0  1.50  0.00)".
	''' Nothing is shown for a user-requested termination.
	''' </summary>
	Private Sub BEMErrorHandler(ByRef udtBEMErrorStructure As BEMErrorStructure)

		' A fresh zero-filled buffer. Any bytes the DLL does not write stay 0 and are dropped
		' later by BEMByteArrayToString.
		Dim bytErrStr(STRSIZEMAX) As Byte
		Dim strErrStr As String
		CalcEngineBEMDLLGetError(udtBEMErrorStructure)
		CalcEngineBEMDLLGetErrorAsString(udtBEMErrorStructure, bytErrStr(0), STRSIZEMAX)
		' Integer codes are formatted with "0" and Double codes with "0.00", separated by two
		' spaces inside parentheses.
		strErrStr = BEMByteArrayToString(bytErrStr) & vbCrLf & vbCrLf & "(" & Format(udtBEMErrorStructure.nError, "0") & "  " & Format(udtBEMErrorStructure.nErrParam1, "0") & "  " & Format(udtBEMErrorStructure.nErrParam2, "0") & "  " & Format(udtBEMErrorStructure.dErrParam3, "0.00") & "  " & Format(udtBEMErrorStructure.dErrParam4, "0.00") & ")"
		If udtBEMErrorStructure.nError <> BEM_ERROR_USER_REQUEST_TERMINATION Then
			MsgBox(strErrStr)
		End If
	End Sub
	''' <summary>
	''' Skips every zero byte instead of stopping at the first one, maps each remaining byte through
	''' Chr, then trims both ends. For example, bytes 65,0,66,32,0 become "AB " and then "AB". Bytes
	''' above 127 are converted using the system's ANSI code page.
	''' </summary>
	Private Function BEMByteArrayToString(ByVal bytString() As Byte) As String
		Dim strTemp As String
		Dim intI As Integer
		strTemp = ""
		For intI = LBound(bytString) To UBound(bytString)
			If bytString(intI) <> 0 Then
				strTemp = strTemp & Chr(bytString(intI))
			End If
		Next
		BEMByteArrayToString = Trim(strTemp)
	End Function
	''' <summary>
	''' Builds the tagged field array from the input structure and hands it to CalcEngineBEMDLLGC.
	''' It then shows a progress dialog and polls until the engine finishes. The return value is
	''' True only when the GC call succeeded and the returned standard result is flagged valid, and
	''' in that case the result is copied into udtBEMStdCalcResult. blnGenCalcUserTermination is
	''' only ever set to True here, never cleared, so a True passed in stays True.
	''' </summary>
	Public Function GenCalc_Lossless(ByVal udtBEMGenericCalculationInput As BEMGenericCalculationInputStructure, ByRef udtBEMStdCalcResult As BEMCalcResultStructure, ByRef blnGenCalcUserTermination As Boolean) As Boolean

		Dim blnRet As Boolean
		Dim blnRetVal As Boolean
		Dim udtBEMProgress As BEMCalcProgressStructure
		Dim udtBEMError As BEMErrorStructure
		Dim udtBEMGenCalcData() As BEMGenCalcDataStructure
		Dim udtBEMExtendedResultStruct As BEMCalcExtendedResultStructure

		' A new dialog is created for every call and is closed once polling ends.
		Dim f_frmProgress As New frmCalculationProgressDialog

		'---initialise----------------------------
		ReDim udtBEMGenCalcData(0)
		' The array starts with one empty slot. Each add fills the last slot and grows the array
		' by one, so a trailing empty slot always remains. The structure number, mode and wait
		' flag always occupy entries 0 to 2.
		GenCalc_AddFunctionToArray(udtBEMGenCalcData, nIDnTRConfig, udtBEMGenericCalculationInput.dblStructureNumber)
		GenCalc_AddFunctionToArray(udtBEMGenCalcData, nIDnCalculateMode, udtBEMGenericCalculationInput.dblCalculateMode)
		GenCalc_AddFunctionToArray(udtBEMGenCalcData, nIDnWaitForResult, 0.0)
		Dim nIndex As Integer
		' Named parameters follow in input order. A name GenCalc_ParameterToFieldID does not know
		' still produces an entry, tagged with field ID 0, carrying the caller's value.
		For nIndex = 0 To UBound(udtBEMGenericCalculationInput.udtParameters)
			If Len(Trim(udtBEMGenericCalculationInput.udtParameters(nIndex).strParameter)) > 0 Then
				GenCalc_AddFunctionToArray(udtBEMGenCalcData, CInt(GenCalc_ParameterToFieldID(Trim(udtBEMGenericCalculationInput.udtParameters(nIndex).strParameter))), udtBEMGenericCalculationInput.udtParameters(nIndex).dblParameterValue)
			End If
		Next
		' Must run after the named parameters are in the array, because it reads the structure
		' number and the C and CS values back from it before appending derived entries.
		GenCalc_CoatedCoplanar_Parameter_Assignment(udtBEMGenCalcData)
		' If the caller also supplied FSTEPS, the array now holds two FSTEPS entries, the later
		' one being 0. Count example for a structure outside the coated groups: three fixed
		' entries, two named parameters and FSTEPS make six filled entries (indexes 0 to 5), so
		' UBound is 6 and 6 is the count passed to the DLL.
		GenCalc_AddFunctionToArray(udtBEMGenCalcData, nIDnFSTEPS, 0)

		' Set before the engine call but used only afterwards, when the result is queried by
		' reference.
		udtBEMExtendedResultStruct.nBEMFreqExtendedResultStructArrMax = 0
		udtBEMExtendedResultStruct.nudtBEMFreqExtendedResultStructureAddress = IntPtr.Zero
		'-----------------------------------------
		'Calculate the impedance
		blnRet = CalcEngineBEMDLLGC(udtBEMGenCalcData(0), UBound(udtBEMGenCalcData))
		' The dialog appears only after CalcEngineBEMDLLGC returns. blnRet is not examined until
		' polling ends, so even a failed start passes through the wait loop first.
		f_frmProgress.Show()
		f_frmProgress.DialogStyle = "Standard"
		f_frmProgress.StructureLabel = udtBEMGenericCalculationInput.strStructureName
		f_frmProgress.ParametersLabel = udtBEMGenericCalculationInput.strProgressMessage

		'--- wait until the calculation has finished 
		Do While Not CalcEngineBEMDLLQueryCalculationFinished(udtBEMProgress)
			' Each pass copies the engine's progress into the dialog. DoEvents lets the window
			' repaint and handle input while the loop spins. There is no timeout: the loop ends
			' only when the DLL reports completion.
			f_frmProgress.CurrentCalculationStepMax = udtBEMProgress.nCurrentCalculationStepMax
			f_frmProgress.CurrentCalculationStep = udtBEMProgress.nCurrentCalculationStep
			Application.DoEvents()
		Loop
		' The dialog is closed, and DoEvents lets that take effect, before any error handling
		' runs, so an error message box appears after the dialog has gone.
		f_frmProgress.Close()
		Application.DoEvents()
		'--- check whether the calculation was succesfful----------------------------------------------

		If Not blnRet Then
			' The handler fills udtBEMError by reference, which is why nError can be tested on the
			' next line.
			BEMErrorHandler_GenCalc(udtBEMError, udtBEMGenericCalculationInput.blnDisplayMessageOnError)
			blnRetVal = False
			If udtBEMError.nError = BEM_ERROR_USER_REQUEST_TERMINATION Then
				blnGenCalcUserTermination = True
			End If
		Else
			'--- retrieve the result structure 
			CalcEngineBEMDLLQueryFrequencyExtendedCalculationResult(udtBEMExtendedResultStruct)
			'--- get impedance only results
			If Not udtBEMExtendedResultStruct.udtBEMStdCalcResult.bResultValid Then
				' A result flagged invalid is treated the same as a failed start: the error is
				' fetched, the caller may be told, and termination is flagged.
				BEMErrorHandler_GenCalc(udtBEMError, udtBEMGenericCalculationInput.blnDisplayMessageOnError)
				blnRetVal = False
				If udtBEMError.nError = BEM_ERROR_USER_REQUEST_TERMINATION Then
					blnGenCalcUserTermination = True
				End If
			Else
				' This is the only place the caller's result is written. On any failure the
				' caller's structure is left exactly as it was passed in.
				udtBEMStdCalcResult = udtBEMExtendedResultStruct.udtBEMStdCalcResult
				blnRetVal = True
			End If
		End If
		' blnRetVal starts False and becomes True only on the valid-result path.
		GenCalc_Lossless = blnRetVal

	End Function

	''' <summary>
	''' Writes into the current last slot, then grows the array by one with ReDim Preserve. An array
	''' of length 1 becomes length 2 with its new last slot empty. The array must already have at
	''' least one element on entry, which the ReDim to 0 in GenCalc_Lossless ensures.
	''' </summary>
	Private Sub GenCalc_AddFunctionToArray(ByRef BEMGenCalcData() As BEMGenCalcDataStructure, ByVal intFieldID As Integer, ByVal dblValue As Double)
		BEMGenCalcData(UBound(BEMGenCalcData)).nFieldID = intFieldID
		BEMGenCalcData(UBound(BEMGenCalcData)).dData = dblValue
		ReDim Preserve BEMGenCalcData(UBound(BEMGenCalcData) + 1)
	End Sub

	''' <summary>
	''' Compares trimmed names exactly, so unlike GenCalc_ParameterToFieldID it is case-sensitive.
	''' It keeps scanning after a match, so the last match wins. For names "W1", "S1", "W1", looking
	''' up "W1 " returns 2, and a missing name returns -1.
	''' </summary>
	Private Function GenCalc_GetParameterIndex(ByVal udtParameters() As BEMGenericCalculationInputParameterStructure, ByVal strParameterName As String) As Integer
		Dim intIndex As Integer
		Dim intNewIndex As Integer
		intNewIndex = -1
		For intIndex = 0 To UBound(udtParameters)
			If Trim(udtParameters(intIndex).strParameter) = Trim(strParameterName) Then
				intNewIndex = intIndex
			End If
		Next
		GenCalc_GetParameterIndex = intNewIndex
	End Function

	''' <summary>
	''' Maps a parameter name to its engine field ID, ignoring case; the caller trims the name.
	''' Unlisted names return 0. The result is a Double and the caller narrows it with CInt.
	''' </summary>
	Private Function GenCalc_ParameterToFieldID(ByVal strParameterName As String) As Double
		Dim dblValue As Double
		dblValue = 0
		Select Case UCase(strParameterName)
			Case "H1"
				dblValue = nIDdH1
			Case "ER1"
				dblValue = nIDdER1
			Case "H2"
				dblValue = nIDdH2
			Case "ER2"
				dblValue = nIDdER2
			Case "H3"
				dblValue = nIDdH3
			Case "ER3"
				dblValue = nIDdER3
			Case "H4"
				dblValue = nIDdH4
			Case "ER4"
				dblValue = nIDdER4
			Case "W1"
				dblValue = nIDdW1
			Case "W2"
				dblValue = nIDdW2
			Case "S1"
				dblValue = nIDdS1
			Case "T1"
				dblValue = nIDdT1
			Case "T2"
				dblValue = nIDdT2
			Case "T3"
				dblValue = nIDdT3
			Case "CGS1"
				dblValue = nIDdCGS1
			Case "CGS2"
				dblValue = nIDdCGS2
			Case "O1"
				dblValue = nIDdO1
			Case "D1"
				dblValue = nIDdD1
			Case "G1"
				dblValue = nIDdG1
			Case "G2"
				dblValue = nIDdG2
			Case "RER"
				dblValue = nIDdRER
			Case "C1"
				dblValue = nIDdC1
			Case "C2"
				dblValue = nIDdC2
			Case "C3"
				dblValue = nIDdC3
			Case "C4"
				dblValue = nIDdC4
			Case "CER"
				dblValue = nIDdCER
			Case "CS1"
				dblValue = nIDdCS1
			Case "CS2"
				dblValue = nIDdCS2
			Case "CS3"
				dblValue = nIDdCS3
			Case "CS4"
				dblValue = nIDdCS4
			Case "CSER"
				dblValue = nIDdCSER
			Case "TC"
				dblValue = nIDdTC
			Case "TAND"
				dblValue = nIDdTAND
			Case "FMIN"
				dblValue = nIDdFMIN
			Case "FMAX"
				dblValue = nIDdFMAX
			Case "FSTEPS"
				dblValue = nIDnFSTEPS
		End Select
		GenCalc_ParameterToFieldID = dblValue
	End Function

	''' <summary>
	''' Fetches the last error and its text in the same way as BEMErrorHandler, but shows only the
	''' text, with a critical icon and the application name as title. It shows it only when
	''' blnDisplayMessageOnError is True. The error is fetched even when nothing is shown, so the
	''' caller can still test nError.
	''' </summary>
	Private Sub BEMErrorHandler_GenCalc(ByRef udtBEMError As BEMErrorStructure, ByVal blnDisplayMessageOnError As Boolean)
		Dim bytErrStr(STRSIZEMAX) As Byte
		Dim strErrStr As String
		CalcEngineBEMDLLGetError(udtBEMError)
		CalcEngineBEMDLLGetErrorAsString(udtBEMError, bytErrStr(0), STRSIZEMAX)
		strErrStr = BEMByteArrayToString(bytErrStr)
		If udtBEMError.nError <> BEM_ERROR_USER_REQUEST_TERMINATION Then
			If blnDisplayMessageOnError Then
				MsgBox(strErrStr, MsgBoxStyle.Critical, Application.ProductName)
			End If
		End If

	End Sub

	''' <summary>
	''' Scans the field array and keeps the last value seen for the structure number and for each of
	''' C1, C3, C4, CS1, CS3 and CS4; a field that is absent reads as 0. Depending on the structure
	''' group it then appends a C4 entry copied from C3 or C1, and for dual-coated groups also a CS4
	''' entry copied from CS3 or CS1. For example, structure 251 with C1 = 8 appends (1403, 8).
	''' </summary>
	Private Sub GenCalc_CoatedCoplanar_Parameter_Assignment(ByRef udtBEMGenCalcData() As BEMGenCalcDataStructure)
		Dim nLCV As Integer

		Dim dblStructureNumber As Double
		Dim dblC1 As Double
		Dim dblC3 As Double
		Dim dblC4 As Double
		Dim dblCS1 As Double
		Dim dblCS3 As Double
		Dim dblCS4 As Double


		' The loop also visits the empty trailing slot, whose field ID of 0 matches none of the
		' cases.
		For nLCV = 0 To UBound(udtBEMGenCalcData)

			Select Case udtBEMGenCalcData(nLCV).nFieldID
				Case nIDnTRConfig
					dblStructureNumber = udtBEMGenCalcData(nLCV).dData
				Case nIDdC1
					dblC1 = udtBEMGenCalcData(nLCV).dData
				Case nIDdC3
					dblC3 = udtBEMGenCalcData(nLCV).dData
				Case nIDdC4
					dblC4 = udtBEMGenCalcData(nLCV).dData
				Case nIDdCS1
					dblCS1 = udtBEMGenCalcData(nLCV).dData
				Case nIDdCS3
					dblCS3 = udtBEMGenCalcData(nLCV).dData
				Case nIDdCS4
					dblCS4 = udtBEMGenCalcData(nLCV).dData
			End Select
		Next

		' The Double structure number is compared numerically with the Integer constants. The two
		' Select blocks use disjoint ID lists, so a structure number triggers at most one branch
		' in each.
		Select Case dblStructureNumber
			Case COATEDCOPLANARSTRIPS1B_ID, _
				COATEDCOPLANARSTRIPS2B_ID, _
				COATEDCOPLANARSTRIPSWITHLOWERGND1B_ID, _
				COATEDCOPLANARSTRIPSWITHLOWERGND2B_ID, _
				DIFFCOATEDCOPLANARSTRIPS1B_ID, _
				DIFFCOATEDCOPLANARSTRIPS2B_ID, _
				DIFFCOATEDCOPLANARSTRIPSWITHLOWERGND1B_ID, _
				DIFFCOATEDCOPLANARSTRIPSWITHLOWERGND2B_ID
				' The C4 entry is appended even if the caller already supplied C4, which leaves
				' two C4 entries with the derived one last. When C3 was not supplied, the appended
				' value is 0.
				dblC4 = dblC3
				GenCalc_AddFunctionToArray(udtBEMGenCalcData, nIDdC4, dblC4)

			Case COATEDCOPLANARWAVEGUIDE1B_ID, _
				COATEDCOPLANARWAVEGUIDE2B_ID, _
				COATEDCOPLANARWAVEGUIDEWITHLOWERGND1B_ID, _
				COATEDCOPLANARWAVEGUIDEWITHLOWERGND2B_ID, _
				DIFFCOATEDCOPLANARWAVEGUIDE1B_ID, _
				DIFFCOATEDCOPLANARWAVEGUIDE2B_ID, _
				DIFFCOATEDCOPLANARWAVEGUIDEWITHLOWERGND1B_ID, _
				DIFFCOATEDCOPLANARWAVEGUIDEWITHLOWERGND2B_ID

				dblC4 = dblC1
				GenCalc_AddFunctionToArray(udtBEMGenCalcData, nIDdC4, dblC4)

		End Select

		' This block is independent of the one above and covers only the dual-coated groups, where
		' both C4 and CS4 are derived.
		Select Case dblStructureNumber
			Case DUALCOATEDCOPLANARSTRIPSWITHLOWERGND1B_ID, _
				DUALCOATEDCOPLANARSTRIPSWITHLOWERGND2B_ID, _
				DIFFDUALCOATEDCOPLANARSTRIPSWITHLOWERGND1B_ID, _
				DIFFDUALCOATEDCOPLANARSTRIPSWITHLOWERGND2B_ID

				dblC4 = dblC3
				GenCalc_AddFunctionToArray(udtBEMGenCalcData, nIDdC4, dblC4)

				dblCS4 = dblCS3
				GenCalc_AddFunctionToArray(udtBEMGenCalcData, nIDdCS4, dblCS4)

			Case DUALCOATEDCOPLANARWAVEGUIDEWITHLOWERGND1B_ID, _
				DUALCOATEDCOPLANARWAVEGUIDEWITHLOWERGND2B_ID, _
				DIFFDUALCOATEDCOPLANARWAVEGUIDEWITHLOWERGND1B_ID, _
				DIFFDUALCOATEDCOPLANARWAVEGUIDEWITHLOWERGND2B_ID

				dblC4 = dblC1
				GenCalc_AddFunctionToArray(udtBEMGenCalcData, nIDdC4, dblC4)

				dblCS4 = dblCS1
				GenCalc_AddFunctionToArray(udtBEMGenCalcData, nIDdCS4, dblCS4)

		End Select
	End Sub

    'Returns the PCBsi structure name as defined in the IPC 2141 standard
    Public Function GetStructureNameFromStructureNumber(ByVal intStructureNumber As Integer) As String
        ' Starts empty, so any number without a case returns "". That includes MICROCOAXA1B1A_ID,
        ' DIFFEDGECOUPLEDMICROCOAXA1B1A_ID and every cutout-ground ID. The argument is an Integer,
        ' whereas GenCalc_Lossless carries the structure number as a Double.
        Dim strStructureName As String
        strStructureName = ""
        Select Case intStructureNumber
            Case SURFACEMICROSTRIP1B_ID
                strStructureName = "Surface Microstrip 1B"
            Case SURFACEMICROSTRIP2B_ID
                strStructureName = "Surface Microstrip 2B"
            Case COATEDMICROSTRIP1B_ID
                strStructureName = "Coated Microstrip 1B"
            Case COATEDMICROSTRIP2B_ID
                strStructureName = "Coated Microstrip 2B"
            Case DUALCOATEDMICROSTRIP1B_ID
                strStructureName = "Dual Coated Microstrip 1B"
            Case DUALCOATEDMICROSTRIP2B_ID
                strStructureName = "Dual Coated Microstrip 2B"
            Case EMBEDDEDMICROSTRIP1B1A_ID
                strStructureName = "Embedded Microstrip 1B1A"
            Case EMBEDDEDMICROSTRIP1B2A_ID
                strStructureName = "Embedded Microstrip 1B2A"
            Case EMBEDDEDMICROSTRIP1E1B1A_ID
                strStructureName = "Embedded Microstrip 1E1B1A"
            Case EMBEDDEDMICROSTRIP1E1B2A_ID
                strStructureName = "Embedded Microstrip 1E1B2A"
            Case EMBEDDEDMICROSTRIP2B1A_ID
                strStructureName = "Embedded Microstrip 2B1A"
            Case EMBEDDEDMICROSTRIP2B2A_ID
                strStructureName = "Embedded Microstrip 2B2A"
            Case OFFSETSTRIPLINE1B1A_ID
                strStructureName = "Offset Stripline 1B1A"
            Case OFFSETSTRIPLINE1B2A_ID
                strStructureName = "Offset Stripline 1B2A"
            Case OFFSETSTRIPLINE2B1A_ID
                strStructureName = "Offset Stripline 2B1A"
            Case OFFSETSTRIPLINE2B2A_ID
                strStructureName = "Offset Stripline 2B2A"
            Case DIFFEDGECOUPLEDSURFACEMICROSTRIP1B_ID
                strStructureName = "Edge-Coupled Surface Microstrip 1B"
            Case DIFFEDGECOUPLEDSURFACEMICROSTRIP2B_ID
                strStructureName = "Edge-Coupled Surface Microstrip 2B"
            Case DIFFEDGECOUPLEDCOATEDMICROSTRIP1B_ID
                strStructureName = "Edge-Coupled Coated Microstrip 1B"
            Case DIFFEDGECOUPLEDCOATEDMICROSTRIP2B_ID
                strStructureName = "Edge-Coupled Coated Microstrip 2B"
            Case DIFFEDGECOUPLEDDUALCOATEDMICROSTRIP1B_ID
                strStructureName = "Edge-Coupled Dual Coated Microstrip 1B"
            Case DIFFEDGECOUPLEDDUALCOATEDMICROSTRIP2B_ID
                strStructureName = "Edge-Coupled Dual Coated Microstrip 2B"
            Case DIFFEDGECOUPLEDEMBEDDEDMICROSTRIP1B1A_ID
                strStructureName = "Edge-Coupled Embedded Microstrip 1B1A"
            Case DIFFEDGECOUPLEDEMBEDDEDMICROSTRIP1B2A_ID
                strStructureName = "Edge-Coupled Embedded Microstrip 1B2A"
            Case DIFFEDGECOUPLEDEMBEDDEDMICROSTRIP1E1B1A_ID
                strStructureName = "Edge-Coupled Embedded Microstrip 1E1B1A"
            Case DIFFEDGECOUPLEDEMBEDDEDMICROSTRIP1E1B2A_ID
                strStructureName = "Edge-Coupled Embedded Microstrip 1E1B2A"
            Case DIFFEDGECOUPLEDEMBEDDEDMICROSTRIP2B1A_ID
                strStructureName = "Edge-Coupled Embedded Microstrip 2B1A"
            Case DIFFEDGECOUPLEDEMBEDDEDMICROSTRIP2B2A_ID
                strStructureName = "Edge-Coupled Embedded Microstrip 2B2A"
            Case DIFFEDGECOUPLEDEMBEDDEDMICROSTRIP1B1A1R_ID
                strStructureName = "Edge-Coupled Embedded Microstrip 1B1A1R"
            Case DIFFEDGECOUPLEDEMBEDDEDMICROSTRIP1B2A1R_ID
                strStructureName = "Edge-Coupled Embedded Microstrip 1B2A1R"
            Case DIFFEDGECOUPLEDEMBEDDEDMICROSTRIP2B1A1R_ID
                strStructureName = "Edge-Coupled Embedded Microstrip 2B1A1R"
            Case DIFFEDGECOUPLEDEMBEDDEDMICROSTRIP2B2A1R_ID
                strStructureName = "Edge-Coupled Embedded Microstrip 2B2A1R"
            Case DIFFOFFSETSTRIPLINE1B1A_ID
                strStructureName = "Edge-Coupled Offset Stripline 1B1A"
            Case DIFFOFFSETSTRIPLINE1B2A_ID
                strStructureName = "Edge-Coupled Offset Stripline 1B2A"
            Case DIFFOFFSETSTRIPLINE2B1A_ID
                strStructureName = "Edge-Coupled Offset Stripline 2B1A"
            Case DIFFOFFSETSTRIPLINE2B2A_ID
                strStructureName = "Edge-Coupled Offset Stripline 2B2A"
            Case DIFFOFFSETSTRIPLINE1B1A1R_ID
                strStructureName = "Edge-Coupled Offset Stripline 1B1A1R"
            Case DIFFOFFSETSTRIPLINE1B2A1R_ID
                strStructureName = "Edge-Coupled Offset Stripline 1B2A1R"
            Case DIFFOFFSETSTRIPLINE2B1A1R_ID
                strStructureName = "Edge-Coupled Offset Stripline 2B1A1R"
            Case DIFFBROADSIDESTRIPLINE2S_ID
                strStructureName = "Broadside-Coupled Stripline 2S"
            Case DIFFBROADSIDESTRIPLINE1E2S_ID
                strStructureName = "Broadside-Coupled Stripline 1E2S"
            Case DIFFBROADSIDESTRIPLINE3S_ID
                strStructureName = "Broadside-Coupled Stripline 3S"
            Case DIFFBROADSIDESTRIPLINE1E3S_ID
                strStructureName = "Broadside-Coupled Stripline 1E3S"
            Case DIFFEDGECOUPLEDSURFACEMICROSTRIPWITHOUTGND1B_ID
                strStructureName = "Edge-Coupled Surface Without Ground 1B"
            Case DIFFEDGECOUPLEDSURFACEMICROSTRIPWITHOUTGND2B_ID
                strStructureName = "Edge-Coupled Surface Without Ground 2B"
            Case DIFFEDGECOUPLEDCOATEDMICROSTRIPWITHOUTGND1B_ID
                strStructureName = "Edge-Coupled Coated Without Ground 1B"
            Case DIFFEDGECOUPLEDCOATEDMICROSTRIPWITHOUTGND2B_ID
                strStructureName = "Edge-Coupled Coated Without Ground 2B"
            Case DIFFEDGECOUPLEDEMBEDDEDMICROSTRIPWITHOUTGND1B1A_ID
                strStructureName = "Edge-Coupled Embedded Without Ground 1B1A"
            Case DIFFEDGECOUPLEDEMBEDDEDMICROSTRIPWITHOUTGND2B1A_ID
                strStructureName = "Edge-Coupled Embedded Without Ground 2B1A"
            Case DIFFEDGECOUPLEDEMBEDDEDMICROSTRIPWITHOUTGND1B2A_ID
                strStructureName = "Edge-Coupled Embedded Without Ground 1B2A"
            Case DIFFBROADSIDESTRIPLINEWITHOUTGND2S_ID
                strStructureName = "Broadside-Coupled Without Ground 2S"

            Case SURFACECOPLANARSTRIPS1B_ID
                strStructureName = "Surface Coplanar Strips 1B"
            Case SURFACECOPLANARSTRIPS2B_ID
                strStructureName = "Surface Coplanar Strips 2B"
            Case SURFACECOPLANARSTRIPSWITHLOWERGND1B_ID
                strStructureName = "Surface Coplanar Strips With Lower Ground 1B"
            Case SURFACECOPLANARSTRIPSWITHLOWERGND2B_ID
                strStructureName = "Surface Coplanar Strips With Lower Ground 2B"
            Case SURFACECOPLANARWAVEGUIDE1B_ID
                strStructureName = "Surface Coplanar Waveguide 1B"
            Case SURFACECOPLANARWAVEGUIDE2B_ID
                strStructureName = "Surface Coplanar Waveguide 2B"
            Case SURFACECOPLANARWAVEGUIDEWITHLOWERGND1B_ID
                strStructureName = "Surface Coplanar Waveguide With Lower Ground 1B"
            Case SURFACECOPLANARWAVEGUIDEWITHLOWERGND2B_ID
                strStructureName = "Surface Coplanar Waveguide With Lower Ground 2B"

            Case COATEDCOPLANARSTRIPS1B_ID
                strStructureName = "Coated Coplanar Strips 1B"
            Case COATEDCOPLANARSTRIPS2B_ID
                strStructureName = "Coated Coplanar Strips 2B"
            Case COATEDCOPLANARSTRIPSWITHLOWERGND1B_ID
                strStructureName = "Coated Coplanar Strips With Lower Ground 1B"
            Case COATEDCOPLANARSTRIPSWITHLOWERGND2B_ID
                strStructureName = "Coated Coplanar Strips With Lower Ground 2B"
            Case DUALCOATEDCOPLANARSTRIPSWITHLOWERGND1B_ID
                strStructureName = "Dual Coated Coplanar Strips With Lower Ground 1B"
            Case DUALCOATEDCOPLANARSTRIPSWITHLOWERGND2B_ID
                strStructureName = "Dual Coated Coplanar Strips With Lower Ground 2B"
            Case COATEDCOPLANARWAVEGUIDE1B_ID
                strStructureName = "Coated Coplanar Waveguide 1B"
            Case COATEDCOPLANARWAVEGUIDE2B_ID
                strStructureName = "Coated Coplanar Waveguide 2B"
            Case COATEDCOPLANARWAVEGUIDEWITHLOWERGND1B_ID
                strStructureName = "Coated Coplanar Waveguide With Lower Ground 1B"
            Case COATEDCOPLANARWAVEGUIDEWITHLOWERGND2B_ID
                strStructureName = "Coated Coplanar Waveguide With Lower Ground 2B"
            Case DUALCOATEDCOPLANARWAVEGUIDEWITHLOWERGND1B_ID
                strStructureName = "Dual Coated Coplanar Waveguide With Lower Ground 1B"
            Case DUALCOATEDCOPLANARWAVEGUIDEWITHLOWERGND2B_ID
                strStructureName = "Dual Coated Coplanar Waveguide With Lower Ground 2B"

            Case EMBEDDEDCOPLANARSTRIPS1B1A_ID
                strStructureName = "Embedded Coplanar Strips 1B1A"
            Case EMBEDDEDCOPLANARSTRIPS2B1A_ID
                strStructureName = "Embedded Coplanar Strips 2B1A"
            Case EMBEDDEDCOPLANARSTRIPSWITHLOWERGND1B1A_ID
                strStructureName = "Embedded Coplanar Strips With Lower Ground 1B1A"
            Case EMBEDDEDCOPLANARSTRIPSWITHLOWERGND2B1A_ID
                strStructureName = "Embedded Coplanar Strips With Lower Ground 2B1A"
            Case EMBEDDEDCOPLANARWAVEGUIDE1B1A_ID
                strStructureName = "Embedded Coplanar Waveguide 1B1A"
            Case EMBEDDEDCOPLANARWAVEGUIDE2B1A_ID
                strStructureName = "Embedded Coplanar Waveguide 2B1A"
            Case EMBEDDEDCOPLANARWAVEGUIDEWITHLOWERGND1B1A_ID
                strStructureName = "Embedded Coplanar Waveguide With Lower Ground 1B1A"
            Case EMBEDDEDCOPLANARWAVEGUIDEWITHLOWERGND2B1A_ID
                strStructureName = "Embedded Coplanar Waveguide With Lower Ground 2B1A"

            Case OFFSETCOPLANARSTRIPS1B1A_ID
                strStructureName = "Offset Coplanar Strips 1B1A"
            Case OFFSETCOPLANARSTRIPS1B2A_ID
                strStructureName = "Offset Coplanar Strips 1B2A"
            Case OFFSETCOPLANARSTRIPS2B1A_ID
                strStructureName = "Offset Coplanar Strips 2B1A"
            Case OFFSETCOPLANARSTRIPS2B2A_ID
                strStructureName = "Offset Coplanar Strips 2B2A"

            Case OFFSETCOPLANARWAVEGUIDE1B1A_ID
                strStructureName = "Offset Coplanar Waveguide 1B1A"
            Case OFFSETCOPLANARWAVEGUIDE1B2A_ID
                strStructureName = "Offset Coplanar Waveguide 1B2A"
            Case OFFSETCOPLANARWAVEGUIDE2B1A_ID
                strStructureName = "Offset Coplanar Waveguide 2B1A"
            Case OFFSETCOPLANARWAVEGUIDE2B2A_ID
                strStructureName = "Offset Coplanar Waveguide 2B2A"

            Case DIFFSURFACECOPLANARSTRIPS1B_ID
                strStructureName = "Differential Surface Coplanar Strips 1B"
            Case DIFFSURFACECOPLANARSTRIPS2B_ID
                strStructureName = "Differential Surface Coplanar Strips 2B"
            Case DIFFSURFACECOPLANARSTRIPSWITHLOWERGND1B_ID
                strStructureName = "Differential Surface Coplanar Strips With Lower Ground 1B"
            Case DIFFSURFACECOPLANARSTRIPSWITHLOWERGND2B_ID
                strStructureName = "Differential Surface Coplanar Strips With Lower Ground 2B"

            Case DIFFSURFACECOPLANARWAVEGUIDE1B_ID
                strStructureName = "Differential Surface Coplanar Waveguide 1B"
            Case DIFFSURFACECOPLANARWAVEGUIDE2B_ID
                strStructureName = "Differential Surface Coplanar Waveguide 2B"
            Case DIFFSURFACECOPLANARWAVEGUIDEWITHLOWERGND1B_ID
                strStructureName = "Differential Surface Coplanar Waveguide With Lower Ground 1B"
            Case DIFFSURFACECOPLANARWAVEGUIDEWITHLOWERGND2B_ID
                strStructureName = "Differential Surface Coplanar Waveguide With Lower Ground 2B"

            Case DIFFCOATEDCOPLANARSTRIPS1B_ID
                strStructureName = "Differential Coated Coplanar Strips 1B"
            Case DIFFCOATEDCOPLANARSTRIPS2B_ID
                strStructureName = "Differential Coated Coplanar Strips 2B"
            Case DIFFCOATEDCOPLANARSTRIPSWITHLOWERGND1B_ID
                strStructureName = "Differential Coated Coplanar Strips With Lower Ground 1B"
            Case DIFFCOATEDCOPLANARSTRIPSWITHLOWERGND2B_ID
                strStructureName = "Differential Coated Coplanar Strips With Lower Ground 2B"
            Case DIFFDUALCOATEDCOPLANARSTRIPSWITHLOWERGND1B_ID
                strStructureName = "Differential Dual Coated Coplanar Strips With Lower Ground 1B"
            Case DIFFDUALCOATEDCOPLANARSTRIPSWITHLOWERGND2B_ID
                strStructureName = "Differential Dual Coated Coplanar Strips With Lower Ground 2B"

            Case DIFFCOATEDCOPLANARWAVEGUIDE1B_ID
                strStructureName = "Differential Coated Coplanar Waveguide 1B"
            Case DIFFCOATEDCOPLANARWAVEGUIDE2B_ID
                strStructureName = "Differential Coated Coplanar Waveguide 2B"
            Case DIFFCOATEDCOPLANARWAVEGUIDEWITHLOWERGND1B_ID
                strStructureName = "Differential Coated Coplanar Waveguide With Lower Ground 1B"
            Case DIFFCOATEDCOPLANARWAVEGUIDEWITHLOWERGND2B_ID
                strStructureName = "Differential Coated Coplanar Waveguide With Lower Ground 2B"
            Case DIFFDUALCOATEDCOPLANARWAVEGUIDEWITHLOWERGND1B_ID
                strStructureName = "Differential Dual Coated Coplanar Waveguide With Lower Ground 1B"
            Case DIFFDUALCOATEDCOPLANARWAVEGUIDEWITHLOWERGND2B_ID
                strStructureName = "Differential Dual Coated Coplanar Waveguide With Lower Ground 2B"

            Case DIFFEMBEDDEDCOPLANARSTRIPS1B1A_ID
                strStructureName = "Differential Embedded Coplanar Strips 1B1A"
            Case DIFFEMBEDDEDCOPLANARSTRIPS2B1A_ID
                strStructureName = "Differential Embedded Coplanar Strips 2B1A"
            Case DIFFEMBEDDEDCOPLANARSTRIPSWITHLOWERGND1B1A_ID
                strStructureName = "Differential Embedded Coplanar Strips With Lower Ground 1B1A"
            Case DIFFEMBEDDEDCOPLANARSTRIPSWITHLOWERGND2B1A_ID
                strStructureName = "Differential Embedded Coplanar Strips With Lower Ground 2B1A"

            Case DIFFEMBEDDEDCOPLANARWAVEGUIDE1B1A_ID
                strStructureName = "Differential Embedded Coplanar Waveguide 1B1A"
            Case DIFFEMBEDDEDCOPLANARWAVEGUIDE2B1A_ID
                strStructureName = "Differential Embedded Coplanar Waveguide 2B1A"
            Case DIFFEMBEDDEDCOPLANARWAVEGUIDEWITHLOWERGND1B1A_ID
                strStructureName = "Differential Embedded Coplanar Waveguide With Lower Ground 1B1A"
            Case DIFFEMBEDDEDCOPLANARWAVEGUIDEWITHLOWERGND2B1A_ID
                strStructureName = "Differential Embedded Coplanar Waveguide With Lower Ground 2B1A"

            Case DIFFOFFSETCOPLANARSTRIPS1B1A_ID
                strStructureName = "Differential Offset Coplanar Strips 1B1A"
            Case DIFFOFFSETCOPLANARSTRIPS1B2A_ID
                strStructureName = "Differential Offset Coplanar Strips 1B2A"
            Case DIFFOFFSETCOPLANARSTRIPS2B1A_ID
                strStructureName = "Differential Offset Coplanar Strips 2B1A"
            Case DIFFOFFSETCOPLANARSTRIPS2B2A_ID
                strStructureName = "Differential Offset Coplanar Strips 2B2A"

            Case DIFFOFFSETCOPLANARWAVEGUIDE1B1A_ID
                strStructureName = "Differential Offset Coplanar Waveguide 1B1A"
            Case DIFFOFFSETCOPLANARWAVEGUIDE1B2A_ID
                strStructureName = "Differential Offset Coplanar Waveguide 1B2A"
            Case DIFFOFFSETCOPLANARWAVEGUIDE2B1A_ID
                strStructureName = "Differential Offset Coplanar Waveguide 2B1A"
            Case DIFFOFFSETCOPLANARWAVEGUIDE2B2A_ID
                strStructureName = "Differential Offset Coplanar Waveguide 2B2A"
        End Select
        GetStructureNameFromStructureNumber = strStructureName
    End Function

    ''' <summary>
    ''' Being Shared, this needs no instance of the class. It asks the DLL to stop with bWait set to
    ''' False and discards the DLL's Boolean result.
    ''' </summary>
    Public Shared Sub BEMTerminateCalculation()
        CalcEngineBEMDLLTerminateCalculation(False)
    End Sub

End Class
