' A Windows Forms user control that edits a module of robot motion objects: locations, motion
' profiles and reference frames. Assigning GplText parses the text with GetObjectBlocks into three
' ArrayLists, InitTreeView rebuilds the tree from them, and reading GplText rebuilds the text with
' EncodeOutput. Selecting a tree node puts the matching definition into the property grid. Buttons
' and context-menu items go through ExecuteAppAction to add, remove or record objects. Tree nodes
' are tied to their objects only by name, so node text and object names must stay equal.
' GplObjectChanged is raised after edits.
Imports System.Text.RegularExpressions
Imports System.Globalization

Public Class GplMotionObjectEdit
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' InitializeComponent must run before InitControl, because InitControl reads tvObjects and
    ''' enables or disables the buttons and menu items that the designer code creates.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The three lists are still empty at this point, so only the three root nodes appear. No
        ' node is selected yet, so SetConditionals receives Nothing and disables every button and
        ' menu item until the user picks a node.
        InitControl()
    End Sub

#Region "Control Data Structures"
    '********************************************************************
    '* Data structures.
    '* Needed to extend structures in "PObjectData.vb" because individual
    '* items needed attributes used for "Property Grid" display.
    '********************************************************************

    Public Enum ConfigType : none
        Lefty
        Righty
        Above
        Below
    End Enum
    ''' <summary>
    ''' The integer value of each member (Row_Column_Layer = 0 through Layer_Column_Row = 5) is what
    ''' DecodeMotionFrame reads from a PalletOrder line and what EncodeOutput writes back. For
    ''' example, Column_Row_Layer is written as "PalletOrder = 2".
    ''' </summary>
    Public Enum FramePalletOrder : Row_Column_Layer
        Row_Layer_Column
        Column_Row_Layer
        Column_Layer_Row
        Layer_Row_Column
        Layer_Column_Row
    End Enum
    ''' <summary>
    ''' EncodeOutput writes Type as the integer value (RefFrame 0, PalletFrame 1), and it writes the
    ''' pallet lines only when the value is PalletFrame.
    ''' </summary>
    Public Enum FrameType : RefFrame ': 0
        PalletFrame ': 1
    End Enum
    'Declare MotionObjects
    Public Enum LocationType : Cartesian
        ''' <summary>
        ''' Cartesian is 0 and Angles is 1, matching the "Type = 0" and "Type = 1" lines that
        ''' EncodeOutput writes and that DecodeMotionLocation converts back with CType(CInt(...)).
        ''' </summary>
        Angles
    End Enum
    Public Enum MotionScurves : Standard
        SinType1
        SinType2
        SinType3
        Trapazoid
    End Enum
    Public Enum MotionTolerance : Coarse
        Fine
        SuperFine
        None
    End Enum
    ''' <summary>
    ''' Each tree node carries one of these values in its Tag. The three Root values mark the fixed
    ''' top-level group nodes and the others mark individual objects. AfterSelect, SetConditionals,
    ''' AddComponent and RemoveComponent all branch on this value.
    ''' </summary>
    Public Enum ObjectType
        MotionLocationRoot
        MotionLocation
        MotionProfileRoot
        MotionProfile
        MotionFrameRoot
        MotionFrame
        MotionCartesian
    End Enum
    ''' <summary>
    ''' The buttons and the context-menu items map onto these actions, so both entry points share
    ''' one code path in ExecuteAppAction.
    ''' </summary>
    Public Enum AppAction
        AddComponent
        RemoveComponent
        Record
    End Enum

#End Region

#Region "Class Data Structures"
    '********************************************************************
    '* Class representation of Motion Objects.
    '********************************************************************

    Public Class MotionLocationDefinition
        ''' <summary>
        ''' Holds one location object as shown in the property grid. Category and Description
        ''' attributes group and explain each property there. Cartesian fields (X through Roll) and
        ''' twelve joint angles are stored side by side. Type decides which set EncodeOutput writes
        ''' out, and RecordLocation zeroes the other set.
        ''' </summary>
        Private mlName As String = "DefaultLocation"
        <System.ComponentModel.DefaultValueAttribute(0)> _
            <System.ComponentModel.CategoryAttribute("Identity"), _
                System.ComponentModel.DescriptionAttribute("This is the name used to reference the Location during programming")> _
                Public Property LocationName() As String
            Get
                Return mlName
            End Get
            Set(ByVal Value As String)
                mlName = Value
            End Set
        End Property

        ''' <summary>
        ''' Read with CInt from a "Config = n" line and written back with Integer.ToString, so any
        ''' integer passes through unchanged.
        ''' </summary>
        Private mlConfig As Integer = 0
        <System.ComponentModel.DefaultValueAttribute(0)> _
            <System.ComponentModel.CategoryAttribute("Motion"), _
                System.ComponentModel.DescriptionAttribute("Sets bitmask that specifies how the Cartesian position of a Location Object is to be converted to a set of axis position values.")> _
                Public Property Config() As Integer
            Get
                Return mlConfig
            End Get
            Set(ByVal Value As Integer)
                mlConfig = Value
            End Set
        End Property

        ''' <summary>
        ''' Written to the output only when non-empty. The decoder stores the trimmed text after "="
        ''' as is.
        ''' </summary>
        Private mlPos As String = ""
        <System.ComponentModel.DefaultValueAttribute(0)> _
            <System.ComponentModel.CategoryAttribute("Motion"), _
                System.ComponentModel.DescriptionAttribute("Sets and gets the name of the location.")> _
                Public Property Pos() As String
            Get
                Return mlPos
            End Get
            Set(ByVal Value As String)
                mlPos = Value
            End Set
        End Property

        ''' <summary>
        ''' Stores only the name of another object. DecodeMotionLocation keeps the text before the
        ''' first '.', and EncodeOutput appends ".PosWrtRef" again. For example, "P1.PosWrtRef =
        ''' P0.PosWrtRef" is stored as "P0" and written back as "P0.PosWrtRef".
        ''' </summary>
        Private mlPosWrtRef As String = ""
        <System.ComponentModel.DefaultValueAttribute(0)> _
            <System.ComponentModel.CategoryAttribute("Motion"), _
                System.ComponentModel.DescriptionAttribute("Sets and gets the 'position with respect to the reference frame' value of the Cartesian Location Object while ignorning the reference frame.")> _
                Public Property PosWrtRef() As String
            Get
                Return mlPosWrtRef
            End Get
            Set(ByVal Value As String)
                mlPosWrtRef = Value
            End Set
        End Property

        ''' <summary>
        ''' Written out raw as "RefFrame = name", and only when non-empty.
        ''' </summary>
        Private mlRefFrame As String = ""
        <System.ComponentModel.DefaultValueAttribute(0)> _
            <System.ComponentModel.CategoryAttribute("Motion"), _
                System.ComponentModel.DescriptionAttribute("Sets and gets a pointer to the reference frame object that the location_object is defined relative to.")> _
                Public Property RefFrame() As String
            Get
                Return mlRefFrame
            End Get
            Set(ByVal Value As String)
                mlRefFrame = Value
            End Set
        End Property

        ''' <summary>
        ''' Selects between the XYZ and Angles lines in EncodeOutput and between tree images 6
        ''' (Cartesian) and 1 (Angles).
        ''' </summary>
        Private mlType As LocationType = LocationType.Cartesian
        <System.ComponentModel.DefaultValueAttribute(0)> _
            <System.ComponentModel.CategoryAttribute("Motion"), _
                System.ComponentModel.DescriptionAttribute("Sets and gets the IntegerType of a Location Object, which indicates if the Location Object holds Cartesian or Angles data.")> _
                Public Property Type() As LocationType
            Get
                Return mlType
            End Get
            Set(ByVal Value As LocationType)
                mlType = Value
            End Set
        End Property

        ''' <summary>
        ''' X through Roll are filled together from one "XYZ(x,y,z,yaw,pitch,roll)" line, parsed and
        ''' written with the invariant culture so a '.' decimal point survives any regional setting.
        ''' </summary>
        Private mlX As Single = 0
        <System.ComponentModel.DefaultValueAttribute(0)> _
            <System.ComponentModel.CategoryAttribute("Robot Cartesian Coordinates"), _
                System.ComponentModel.DescriptionAttribute("Sets and gets the displacement along the X-axis, in units of millimeters, for the PosWrtRef value of a Cartesian Location Object.")> _
                Public Property X() As Single
            Get
                Return mlX
            End Get
            Set(ByVal Value As Single)
                mlX = Value
            End Set
        End Property

        Private mlY As Single = 0
        <System.ComponentModel.DefaultValueAttribute(0)> _
            <System.ComponentModel.CategoryAttribute("Robot Cartesian Coordinates"), _
            System.ComponentModel.DescriptionAttribute("Sets and gets the displacement along the Y-axis, in units of millimeters, for the PosWrtRef value of a Cartesian Location Object.")> _
            Public Property Y() As Single
            Get
                Return mlY
            End Get
            Set(ByVal Value As Single)
                mlY = Value
            End Set
        End Property

        Private mlZ As Single = 0
        <System.ComponentModel.DefaultValueAttribute(0)> _
            <System.ComponentModel.CategoryAttribute("Robot Cartesian Coordinates"), _
            System.ComponentModel.DescriptionAttribute("Sets and gets the displacement along the Z-axis, in units of millimeters, for the PosWrtRef value of a Cartesian Location Object.")> _
            Public Property Z() As Single
            Get
                Return mlZ
            End Get
            Set(ByVal Value As Single)
                mlZ = Value
            End Set
        End Property

        Private mlYaw As Single = 0
        <System.ComponentModel.DefaultValueAttribute(0)> _
            <System.ComponentModel.CategoryAttribute("Robot Cartesian Coordinates"), _
            System.ComponentModel.DescriptionAttribute("Sets and gets the displacement along the Yaw-axis, in units of millimeters, for the PosWrtRef value of a Cartesian Location Object.")> _
            Public Property Yaw() As Single
            Get
                Return mlYaw
            End Get
            Set(ByVal Value As Single)
                mlYaw = Value
            End Set
        End Property

        Private mlPitch As Single = 0
        <System.ComponentModel.DefaultValueAttribute(0)> _
            <System.ComponentModel.CategoryAttribute("Robot Cartesian Coordinates"), _
            System.ComponentModel.DescriptionAttribute("Sets and gets the displacement along the Pitch-axis, in units of millimeters, for the PosWrtRef value of a Cartesian Location Object.")> _
            Public Property Pitch() As Single
            Get
                Return mlPitch
            End Get
            Set(ByVal Value As Single)
                mlPitch = Value
            End Set
        End Property

        Private mlRoll As Single = 0
        <System.ComponentModel.DefaultValueAttribute(0)> _
            <System.ComponentModel.CategoryAttribute("Robot Cartesian Coordinates"), _
                System.ComponentModel.DescriptionAttribute("Sets and gets the displacement along the Roll-axis, in units of millimeters, for the PosWrtRef value of a Cartesian Location Object.")> _
                Public Property Roll() As Single
            Get
                Return mlRoll
            End Get
            Set(ByVal Value As Single)
                mlRoll = Value
            End Set
        End Property

        ''' <summary>
        ''' The default of 1.0E+32 is written by Single.ToString as "1E+32", and CSng reads that
        ''' back. Unlike the XYZ and Angles values, this value is formatted and parsed with the
        ''' current culture on both sides.
        ''' </summary>
        Private mlClearance As Single = 1.0E+32
        <System.ComponentModel.DefaultValueAttribute(0)> _
            <System.ComponentModel.CategoryAttribute("Robot Clearance"), _
            System.ComponentModel.DescriptionAttribute("Set and gets the distance in millimeters along a Z-axis that defines the safe approach position to a Location Object.")> _
            Public Property ZClearance() As Single
            Get
                Return mlClearance
            End Get
            Set(ByVal Value As Single)
                mlClearance = Value
            End Set
        End Property

        ''' <summary>
        ''' The decoder sets this only when the text after "=" is exactly true or false, ignoring
        ''' case and spaces. Any other text leaves the default False. EncodeOutput writes
        ''' Boolean.ToString, which gives "True" or "False".
        ''' </summary>
        Private mlWorld As Boolean = False
        <System.ComponentModel.DefaultValueAttribute(0)> _
            <System.ComponentModel.CategoryAttribute("Robot Clearance"), _
                System.ComponentModel.DescriptionAttribute("Sets and gets the Boolean flag that indicates if the ZClearance distance is interpreted as being along the world or tool Z-axis of a Location Object.")> _
                Public Property ZWorld() As Boolean
            Get
                Return mlWorld
            End Get
            Set(ByVal Value As Boolean)
                mlWorld = Value
            End Set
        End Property


        ''' <summary>
        ''' The twelve joint values are filled in order from one "Angles(a1,...,a12)" line. If the
        ''' line has fewer than twelve numbers, the earlier ones are set before the missing index
        ''' throws. For example, "Angles(1,2,3)" sets Angle01 to Angle03 and leaves the rest at 0.
        ''' </summary>
        Private mlAngle1 As Single
        <System.ComponentModel.DefaultValueAttribute(0)> _
                <System.ComponentModel.CategoryAttribute("Robot Angles"), _
                    System.ComponentModel.DescriptionAttribute("Sets the angular position of a single robot joint.")> _
                    Public Property Angle01() As Single
            Get
                Return mlAngle1
            End Get
            Set(ByVal Value As Single)
                mlAngle1 = Value
            End Set
        End Property

        Private mlAngle2 As Single
        <System.ComponentModel.DefaultValueAttribute(0)> _
                <System.ComponentModel.CategoryAttribute("Robot Angles"), _
                    System.ComponentModel.DescriptionAttribute("Sets the angular position of a single robot joint.")> _
                    Public Property Angle02() As Single
            Get
                Return mlAngle2
            End Get
            Set(ByVal Value As Single)
                mlAngle2 = Value
            End Set
        End Property

        Private mlAngle3 As Single
        <System.ComponentModel.DefaultValueAttribute(0)> _
                <System.ComponentModel.CategoryAttribute("Robot Angles"), _
                    System.ComponentModel.DescriptionAttribute("Sets the angular position of a single robot joint.")> _
                    Public Property Angle03() As Single
            Get
                Return mlAngle3
            End Get
            Set(ByVal Value As Single)
                mlAngle3 = Value
            End Set
        End Property

        Private mlAngle4 As Single
        <System.ComponentModel.DefaultValueAttribute(0)> _
                <System.ComponentModel.CategoryAttribute("Robot Angles"), _
                    System.ComponentModel.DescriptionAttribute("Sets the angular position of a single robot joint.")> _
                    Public Property Angle04() As Single
            Get
                Return mlAngle4
            End Get
            Set(ByVal Value As Single)
                mlAngle4 = Value
            End Set
        End Property

        Private mlAngle5 As Single
        <System.ComponentModel.DefaultValueAttribute(0)> _
                <System.ComponentModel.CategoryAttribute("Robot Angles"), _
                    System.ComponentModel.DescriptionAttribute("Sets the angular position of a single robot joint.")> _
                    Public Property Angle05() As Single
            Get
                Return mlAngle5
            End Get
            Set(ByVal Value As Single)
                mlAngle5 = Value
            End Set
        End Property

        Private mlAngle6 As Single
        <System.ComponentModel.DefaultValueAttribute(0)> _
                <System.ComponentModel.CategoryAttribute("Robot Angles"), _
                    System.ComponentModel.DescriptionAttribute("Sets the angular position of a single robot joint.")> _
                    Public Property Angle06() As Single
            Get
                Return mlAngle6
            End Get
            Set(ByVal Value As Single)
                mlAngle6 = Value
            End Set
        End Property

        Private mlAngle7 As Single
        <System.ComponentModel.DefaultValueAttribute(0)> _
                <System.ComponentModel.CategoryAttribute("Robot Angles"), _
                    System.ComponentModel.DescriptionAttribute("Sets the angular position of a single robot joint.")> _
                    Public Property Angle07() As Single
            Get
                Return mlAngle7
            End Get
            Set(ByVal Value As Single)
                mlAngle7 = Value
            End Set
        End Property

        Private mlAngle8 As Single
        <System.ComponentModel.DefaultValueAttribute(0)> _
                <System.ComponentModel.CategoryAttribute("Robot Angles"), _
                    System.ComponentModel.DescriptionAttribute("Sets the angular position of a single robot joint.")> _
                    Public Property Angle08() As Single
            Get
                Return mlAngle8
            End Get
            Set(ByVal Value As Single)
                mlAngle8 = Value
            End Set
        End Property

        Private mlAngle9 As Single
        <System.ComponentModel.DefaultValueAttribute(0)> _
                <System.ComponentModel.CategoryAttribute("Robot Angles"), _
                    System.ComponentModel.DescriptionAttribute("Sets the angular position of a single robot joint.")> _
                    Public Property Angle09() As Single
            Get
                Return mlAngle9
            End Get
            Set(ByVal Value As Single)
                mlAngle9 = Value
            End Set
        End Property

        Private mlAngle10 As Single
        <System.ComponentModel.DefaultValueAttribute(0)> _
                <System.ComponentModel.CategoryAttribute("Robot Angles"), _
                    System.ComponentModel.DescriptionAttribute("Sets the angular position of a single robot joint.")> _
                    Public Property Angle10() As Single
            Get
                Return mlAngle10
            End Get
            Set(ByVal Value As Single)
                mlAngle10 = Value
            End Set
        End Property

        Private mlAngle11 As Single
        <System.ComponentModel.DefaultValueAttribute(0)> _
                <System.ComponentModel.CategoryAttribute("Robot Angles"), _
                    System.ComponentModel.DescriptionAttribute("Sets the angular position of a single robot joint.")> _
                    Public Property Angle11() As Single
            Get
                Return mlAngle11
            End Get
            Set(ByVal Value As Single)
                mlAngle11 = Value
            End Set
        End Property

        Private mlAngle12 As Single
        <System.ComponentModel.DefaultValueAttribute(0)> _
                <System.ComponentModel.CategoryAttribute("Robot Angles"), _
                    System.ComponentModel.DescriptionAttribute("Sets the angular position of a single robot joint.")> _
                    Public Property Angle12() As Single
            Get
                Return mlAngle12
            End Get
            Set(ByVal Value As Single)
                mlAngle12 = Value
            End Set
        End Property
    End Class

    Public Class MotionFrameDefinition
        ''' <summary>
        ''' Holds one reference frame. The pallet arrays use indices 1 to 3 for row, column and
        ''' layer, matching the PalletIndex(n), PalletMaxIndex(n) and PalletPitch(n) lines in the
        ''' GPL text. Index 0 is never read or written.
        ''' </summary>
        Private mfName As String = "DefaultFrame"
        <System.ComponentModel.DefaultValueAttribute(0)> _
            <System.ComponentModel.CategoryAttribute("1. Identity"), _
                System.ComponentModel.DescriptionAttribute("This is the name used to reference a Frame during programming")> _
                Public Property FrameName() As String
            Get
                Return mfName
            End Get
            Set(ByVal Value As String)
                mfName = Value
            End Set
        End Property

        ''' <summary>
        ''' Stored as an Integer while the property is typed FrameType. The property converts
        ''' implicitly in both directions, so the stored number is the enum value (0 or 1).
        ''' </summary>
        Private mfType As Integer = 0
        <System.ComponentModel.DefaultValueAttribute(0)> _
            <System.ComponentModel.CategoryAttribute("1. Identity"), _
                System.ComponentModel.DescriptionAttribute("Sets and gets the Integer Type of a RefFrame Object, which indicates if the object is a basic type or one of the special types of reference frames.")> _
                Public Property FrameType() As FrameType
            Get
                Return mfType
            End Get
            Set(ByVal Value As FrameType)
                mfType = Value
            End Set
        End Property

        ''' <summary>
        ''' Also stored as an Integer behind a FramePalletOrder property. DecodeMotionFrame assigns
        ''' the raw number from the text, which can be any integer.
        ''' </summary>
        Private mfPalletOrder As Integer = 0
        <System.ComponentModel.DefaultValueAttribute(0)> _
            <System.ComponentModel.CategoryAttribute("2. Pallet Settings"), _
                System.ComponentModel.DescriptionAttribute("For a pallet reference frame, sets or gets the parameter that specifies the order in which the row, column, and layer indices are incremented.")> _
                Public Property PalletOrder() As FramePalletOrder
            Get
                Return mfPalletOrder
            End Get
            Set(ByVal Value As FramePalletOrder)
                mfPalletOrder = Value
            End Set
        End Property

        ''' <summary>
        ''' A four-element array (indices 0 to 3). The three PalletPitch properties map 1, 2 and 3
        ''' to row, column and layer. The values stay 0 until set.
        ''' </summary>
        Private mfPalletPitch(3) As Single ' pallet geometry
        <System.ComponentModel.DefaultValueAttribute(0)> _
            <System.ComponentModel.CategoryAttribute("2. Pallet Settings"), _
                System.ComponentModel.DescriptionAttribute("For a pallet reference frame, sets or gets the step size (pitch) between adjacent rows in a pallet.")> _
                Public Property PalletPitchRow() As Single
            Get
                Return mfPalletPitch(1)
            End Get
            Set(ByVal Value As Single)
                mfPalletPitch(1) = Value
            End Set
        End Property

        <System.ComponentModel.DefaultValueAttribute(0)> _
            <System.ComponentModel.CategoryAttribute("2. Pallet Settings"), _
                System.ComponentModel.DescriptionAttribute("For a pallet reference frame, sets or gets the step size (pitch) between adjacent columns in a pallet.")> _
                Public Property PalletPitchColumn() As Single
            Get
                Return mfPalletPitch(2)
            End Get
            Set(ByVal Value As Single)
                mfPalletPitch(2) = Value
            End Set
        End Property

        <System.ComponentModel.DefaultValueAttribute(0)> _
            <System.ComponentModel.CategoryAttribute("2. Pallet Settings"), _
                System.ComponentModel.DescriptionAttribute("For a pallet reference frame, sets or gets the step size (pitch) between adjacent layers in a pallet.")> _
                Public Property PalletPitchLayer() As Single
            Get
                Return mfPalletPitch(3)
            End Get
            Set(ByVal Value As Single)
                mfPalletPitch(3) = Value
            End Set
        End Property

        Private mfPalletMaxIndex(3) As Integer ' pallet geometry
        ''' <summary>
        ''' The default of 1 here matches the constructor, so the property grid treats a freshly
        ''' created frame's counts as unchanged.
        ''' </summary>
        <System.ComponentModel.DefaultValueAttribute(1)> _
            <System.ComponentModel.CategoryAttribute("2. Pallet Settings"), _
                System.ComponentModel.DescriptionAttribute("For a pallet reference frame, sets or gets the number of rows in the pallet.")> _
                Public Property PalletMaxRows() As Integer
            Get
                Return mfPalletMaxIndex(1)
            End Get
            Set(ByVal Value As Integer)
                mfPalletMaxIndex(1) = Value
            End Set
        End Property

        <System.ComponentModel.DefaultValueAttribute(1)> _
            <System.ComponentModel.CategoryAttribute("2. Pallet Settings"), _
                System.ComponentModel.DescriptionAttribute("For a pallet reference frame, sets or gets the number of Columns in the pallet.")> _
                Public Property PalletMaxColumns() As Integer
            Get
                Return mfPalletMaxIndex(2)
            End Get
            Set(ByVal Value As Integer)
                mfPalletMaxIndex(2) = Value
            End Set
        End Property

        <System.ComponentModel.DefaultValueAttribute(1)> _
            <System.ComponentModel.CategoryAttribute("2. Pallet Settings"), _
                System.ComponentModel.DescriptionAttribute("For a pallet reference frame, sets or gets the number of Layers in the pallet.")> _
                Public Property PalletMaxLayers() As Integer
            Get
                Return mfPalletMaxIndex(3)
            End Get
            Set(ByVal Value As Integer)
                mfPalletMaxIndex(3) = Value
            End Set
        End Property

        ''' <summary>
        ''' The row, column and layer index for the next grid position, again held at indices 1 to
        ''' 3.
        ''' </summary>
        Private mfPalletIndex(3) As Integer ' pallet current index 
        ''' <summary>
        ''' Starts every pallet index and every maximum at 1, so a new frame describes a 1x1x1
        ''' pallet positioned at its first cell. Pitches are left at 0.
        ''' </summary>
        Sub New()
            mfPalletIndex(1) = 1
            mfPalletIndex(2) = 1
            mfPalletIndex(3) = 1
            mfPalletMaxIndex(1) = 1
            mfPalletMaxIndex(2) = 1
            mfPalletMaxIndex(3) = 1
        End Sub

        <System.ComponentModel.DefaultValueAttribute(1)> _
            <System.ComponentModel.CategoryAttribute("3. Pallet Index"), _
                System.ComponentModel.DescriptionAttribute("For a pallet reference frame, sets or gets the row index for the next grid position to be accessed.")> _
                Public Property PalletIndexRow() As Integer
            Get
                Return mfPalletIndex(1)
            End Get
            Set(ByVal Value As Integer)
                mfPalletIndex(1) = Value
            End Set
        End Property

        <System.ComponentModel.DefaultValueAttribute(1)> _
            <System.ComponentModel.CategoryAttribute("3. Pallet Index"), _
                System.ComponentModel.DescriptionAttribute("For a pallet reference frame, sets or gets the column index for the next grid position to be accessed.")> _
                Public Property PalletIndexColumn() As Integer
            Get
                Return mfPalletIndex(2)
            End Get
            Set(ByVal Value As Integer)
                mfPalletIndex(2) = Value
            End Set
        End Property

        <System.ComponentModel.DefaultValueAttribute(1)> _
            <System.ComponentModel.CategoryAttribute("3. Pallet Index"), _
                System.ComponentModel.DescriptionAttribute("For a pallet reference frame, sets or gets the layer index for the next grid position to be accessed.")> _
                Public Property PalletIndexLayer() As Integer
            Get
                Return mfPalletIndex(3)
            End Get
            Set(ByVal Value As Integer)
                mfPalletIndex(3) = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Holds one motion profile. Speed, Accel and Decel are percentages (defaults 25, 50 and 50).
    ''' The ramps are in seconds (default 0.1) and InRange defaults to 10. Every field is written
    ''' out on each encode.
    ''' </summary>
    Public Class MotionProfileDefinition
        Private mpName As String = "DefaultProfile"
        <System.ComponentModel.DefaultValueAttribute(0)> _
            <System.ComponentModel.CategoryAttribute("Identity"), _
                System.ComponentModel.DescriptionAttribute("This is the name used to reference the Profile during programming")> _
                Public Property ProfileName() As String
            Get
                Return mpName
            End Get
            Set(ByVal Value As String)
                mpName = Value
            End Set
        End Property

        Private mpSpeed As Integer = 25
        <System.ComponentModel.DefaultValueAttribute(0)> _
            <System.ComponentModel.CategoryAttribute("Motion"), _
                System.ComponentModel.DescriptionAttribute("Peak motion speed specified as a percentage of the nominal speed.")> _
                Public Property Speed() As Integer
            Get
                Return mpSpeed
            End Get
            Set(ByVal Value As Integer)
                mpSpeed = Value
            End Set
        End Property

        Private mpSpeed2 As Integer = 0
        <System.ComponentModel.DefaultValueAttribute(0)> _
            <System.ComponentModel.CategoryAttribute("Motion"), _
                System.ComponentModel.DescriptionAttribute("For future expansion, Not currently used.")> _
                Public Property Speed2() As Integer
            Get
                Return mpSpeed2
            End Get
            Set(ByVal Value As Integer)
                mpSpeed2 = Value
            End Set
        End Property

        Private mpAccel As Integer = 50
        <System.ComponentModel.DefaultValueAttribute(0)> _
            <System.ComponentModel.CategoryAttribute("Motion"), _
                System.ComponentModel.DescriptionAttribute("Peak motion acceleration specified as a percentage of the nominal acceleration.")> _
                Public Property Accel() As Integer
            Get
                Return mpAccel
            End Get
            Set(ByVal Value As Integer)
                mpAccel = Value
            End Set
        End Property

        Private mpDecel As Integer = 50
        <System.ComponentModel.DefaultValueAttribute(0)> _
            <System.ComponentModel.CategoryAttribute("Motion"), _
                System.ComponentModel.DescriptionAttribute("Peak motion deceleration specified as a percentage of the nominal deceleration.")> _
                Public Property Decel() As Integer
            Get
                Return mpDecel
            End Get
            Set(ByVal Value As Integer)
                mpDecel = Value
            End Set
        End Property

        ''' <summary>
        ''' AccelRamp, DecelRamp, Straight and InRange carry no CategoryAttribute, so the property
        ''' grid lists them under its default "Misc" category.
        ''' </summary>
        Private mpAccelRamp As Single = 0.1
        <System.ComponentModel.DefaultValueAttribute(0)> _
              <System.ComponentModel.DescriptionAttribute("Duration for ramping up to the peak acceleration, specified in seconds.")> _
              Public Property AccelRamp() As Single
            Get
                Return mpAccelRamp
            End Get
            Set(ByVal Value As Single)
                mpAccelRamp = Value
            End Set
        End Property

        Private mpDecelRamp As Single = 0.1
        <System.ComponentModel.DefaultValueAttribute(0)> _
                <System.ComponentModel.DescriptionAttribute("Duration for ramping up to the peak deceleration, specified in seconds.")> _
                Public Property DecelRamp() As Single
            Get
                Return mpDecelRamp
            End Get
            Set(ByVal Value As Single)
                mpDecelRamp = Value
            End Set
        End Property

        Private mpStraight As Boolean = False
        <System.ComponentModel.DefaultValueAttribute(0)> _
                <System.ComponentModel.DescriptionAttribute("Boolean indicating if the robot is to follow a straight-line path.")> _
                Public Property Straight() As Boolean
            Get
                Return mpStraight
            End Get
            Set(ByVal Value As Boolean)
                mpStraight = Value
            End Set
        End Property

        Private mpInRange As Single = 10.0
        <System.ComponentModel.DefaultValueAttribute(0)> _
                <System.ComponentModel.DescriptionAttribute("Constraint that specifies if the robot should be stopped at the end of the motion and when the robot is close enough to the final destination to be considered at its final position.")> _
                Public Property InRange() As Single
            Get
                Return mpInRange
            End Get
            Set(ByVal Value As Single)
                mpInRange = Value
            End Set
        End Property
    End Class
#End Region

#Region "Control Method Declarations"

    'Used to record changes being made to the "code"
    Public Event GplObjectChanged()

    ' *** GplText ***
    ' [Purpose]     GplText is the primary method used to expose the data
    '               being managed by an editor component to the end user.
    '               Prior to accessing the data, the caller should verify
    '               component and data validity in order to reduce the
    '               likelihood of error.
    Private moduleName As String
    ''' <summary>
    ''' Default indexed property. The getter records the module name and returns freshly generated
    ''' text. The setter replaces all three lists from the given text, rebuilds the tree and clears
    ''' the grid, so no stale object stays selected. Because the getter stamps the current time into
    ''' the header, two reads can differ even with no edits.
    ''' </summary>
    Default Property GplText(ByVal mName As String) As String
        Get
            moduleName = mName
            Return EncodeOutput(mName)
        End Get
        Set(ByVal Value As String)
            ' If Value is Nothing or empty, GetObjectBlocks returns before clearing anything, so
            ' the previously loaded objects stay and are merely redrawn.
            GetObjectBlocks(Value)
            InitTreeView()
            PropertyGrid1.SelectedObject = Nothing
            moduleName = mName
        End Set
    End Property

    ''' <summary>
    ''' Selects a child node by name under the root whose Tag equals ObjectType, so callers must
    ''' pass a root value such as MotionLocationRoot. Only the part of ObjectName before the first
    ''' '.' is compared, ignoring case. For example, "Loc1.Pos" selects the node "loc1". If nothing
    ''' matches, the selection is left unchanged.
    ''' </summary>
    Public Sub GplIndexTo(ByVal ObjectType As ObjectType, ByVal ObjectName As String)
        Dim t0 As TreeNode
        Dim t1 As TreeNode
        For Each t0 In tvObjects.Nodes
            If t0.Tag = ObjectType Then
                Dim ChildPath() As String = ObjectName.Split(".")
                For Each t1 In t0.Nodes
                    If t1.Text.ToLower = ChildPath(0).ToLower Then
                        t1.Expand()
                        t1.EnsureVisible()
                        tvObjects.SelectedNode = t1
                        tvObjects.Focus()
                        Exit Sub
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Numbers each line for display. The text is split on CR only, and Trim removes the LF left at
    ''' the start of each piece. For example, "a" CrLf "b" CrLf becomes "1. a", "2. b" and a final
    ''' "3. " for the empty piece after the last CrLf. r starts as Nothing, which &amp; treats as an
    ''' empty string.
    ''' </summary>
    Private Function FormatWithNumbers(ByVal data As String) As String
        Dim p As Integer
        Dim r As String
        Dim t As String() = data.Split(ControlChars.Cr)
        For p = 0 To t.Length - 1 Step 1
            r &= (p + 1) & ". " & t(p).Trim() & ControlChars.CrLf
        Next
        Return r
    End Function

    '*** ExecuteAppAction
    '[Purpose]      ExecuteAppAction handles application event actions for the
    '               system wide object.
    Private Sub ExecuteAppAction(ByVal action As AppAction)
        ' Dispatches a button or menu action to its handler. Any other value does nothing.
        Select Case action
            Case AppAction.AddComponent
                AddComponent()
            Case AppAction.Record
                RecordLocation()
            Case AppAction.RemoveComponent
                RemoveComponent()
        End Select
    End Sub

#End Region

#Region "Control Methods"

    Private Sub InitControl()
        InitTreeView()
        SetConditionals(tvObjects.SelectedNode)
    End Sub

    ''' <summary>
    ''' Rebuilds the tree from scratch in a fixed order: locations, then profiles, then frames. Each
    ''' child's text is the object's name, which is how every other handler finds the object again.
    ''' Image indices: location root 0, angle location 1, profile root 2, profile 3, frame root 4,
    ''' frame 5, Cartesian location 6. AddComponent and PropertyValueChanged reuse these numbers.
    ''' </summary>
    Private Sub InitTreeView()
        tvObjects.Nodes.Clear()
        Dim ml As MotionLocationDefinition
        Dim mp As MotionProfileDefinition
        Dim mf As MotionFrameDefinition

        Dim mlRoot, mpRoot, mfRoot, mTemp As TreeNode

        mlRoot = New TreeNode()
        mlRoot.Tag = ObjectType.MotionLocationRoot
        mlRoot.SelectedImageIndex = 0
        mlRoot.ImageIndex = 0
        mlRoot.Text = "Motion Location"
        tvObjects.Nodes.Add(mlRoot)

        For Each ml In MotionLocations
            mTemp = New TreeNode()
            mTemp.Tag = ObjectType.MotionLocation
            mTemp.Text = ml.LocationName
            If ml.Type = LocationType.Angles Then
                mTemp.ImageIndex = 1
                mTemp.SelectedImageIndex = 1
            Else
                mTemp.ImageIndex = 6
                mTemp.SelectedImageIndex = 6
            End If
            mlRoot.Nodes.Add(mTemp)
        Next

        mpRoot = New TreeNode()
        mpRoot.Tag = ObjectType.MotionProfileRoot
        mpRoot.SelectedImageIndex = 2
        mpRoot.ImageIndex = 2
        mpRoot.Text = "Motion Profile"
        tvObjects.Nodes.Add(mpRoot)

        For Each mp In MotionProfiles
            mTemp = New TreeNode()
            mTemp.Tag = ObjectType.MotionProfile
            mTemp.Text = mp.ProfileName
            mTemp.ImageIndex = 3
            mTemp.SelectedImageIndex = 3
            mpRoot.Nodes.Add(mTemp)
        Next

        mfRoot = New TreeNode()
        mfRoot.Tag = ObjectType.MotionFrameRoot
        mfRoot.SelectedImageIndex = 4
        mfRoot.ImageIndex = 4
        mfRoot.Text = "Motion Frame"
        tvObjects.Nodes.Add(mfRoot)

        For Each mf In MotionFrames
            mTemp = New TreeNode()
            mTemp.Tag = ObjectType.MotionFrame
            mTemp.Text = mf.FrameName
            mTemp.ImageIndex = 5
            mTemp.SelectedImageIndex = 5
            mfRoot.Nodes.Add(mTemp)
        Next

    End Sub

    ''' <summary>
    ''' Untyped lists of MotionLocationDefinition, MotionProfileDefinition and
    ''' MotionFrameDefinition. Their order (parse order, then additions appended) is the order
    ''' EncodeOutput writes declarations and blocks in.
    ''' </summary>
    Private MotionLocations As New ArrayList()
    Private MotionProfiles As New ArrayList()
    Private MotionFrames As New ArrayList()
    ''' <summary>
    ''' Splits the text into blocks between matching start and end tags and decodes each one. The
    ''' r-th start tag is paired with the r-th end tag, so blocks must not nest and every start
    ''' needs an end. A missing end tag makes the indexer throw, and nothing here catches that. Each
    ''' list is cleared just before its own kind is parsed.
    ''' </summary>
    Private Function GetObjectBlocks(ByVal DataIn As String) As String()
        If (DataIn Is Nothing OrElse DataIn.Length = 0) Then
            Return Nothing
        End If
        Dim MotionLocationStart As MatchCollection
        Dim MotionLocationEnd As MatchCollection
        Dim MotionProfileStart As MatchCollection
        Dim MotionProfileEnd As MatchCollection
        Dim MotionFrameStart As MatchCollection
        Dim MotionFrameEnd As MatchCollection
        Dim r As Integer
        Dim StrPart As String
        Dim StartIndex As Integer
        Dim EndIndex As Integer
        Dim moduleDef As MotionLocationDefinition
        Dim profileDef As MotionProfileDefinition
        Dim frameDef As MotionFrameDefinition

        'Get Motion Locations
        MotionLocations.Clear()
        ' The tags contain no regex metacharacters, so these patterns match the literal text.
        ' Finding them inside the commented "'<MotionLocation>Name" lines that EncodeOutput writes
        ' is what lets the output be read back in.
        MotionLocationStart = Regex.Matches(DataIn, "<MotionLocation>")
        MotionLocationEnd = Regex.Matches(DataIn, "</MotionLocation>")
        For r = 0 To MotionLocationStart.Count() - 1 Step 1
            ' The block starts right after the tag, so its first line is the object name. For
            ' example, "'<MotionLocation>P1" CrLf "P1 = New Location" gives a block beginning
            ' "P1", CR, LF.
            StartIndex = MotionLocationStart(r).Index + "<MotionLocation>".Length
            EndIndex = MotionLocationEnd(r).Index
            ' The block runs up to the end tag, so it also carries the indentation and apostrophe
            ' of the closing line. That last fragment has no '.' and is ignored by the decoder.
            StrPart = DataIn.Substring(StartIndex, EndIndex - StartIndex)
            moduleDef = New MotionLocationDefinition()
            ' As in the other decoders, a malformed number in DecodeMotionLocation skips only its
            ' own line and leaves the default in place.
            moduleDef = DecodeMotionLocation(StrPart)
            MotionLocations.Add(moduleDef)
        Next

        'Get Motion Profiles
        MotionProfiles.Clear()
        MotionProfileStart = Regex.Matches(DataIn, "<MotionProfile>")
        MotionProfileEnd = Regex.Matches(DataIn, "</MotionProfile>")
        For r = 0 To MotionProfileStart.Count() - 1 Step 1
            StartIndex = MotionProfileStart(r).Index + "<MotionProfile>".Length
            EndIndex = MotionProfileEnd(r).Index
            StrPart = DataIn.Substring(StartIndex, EndIndex - StartIndex)
            profileDef = New MotionProfileDefinition()
            profileDef = DecodeMotionProfile(StrPart)
            MotionProfiles.Add(profileDef)
        Next

        'Get Motion Frames
        MotionFrames.Clear()
        MotionFrameStart = Regex.Matches(DataIn, "<MotionFrame>")
        MotionFrameEnd = Regex.Matches(DataIn, "</MotionFrame>")
        For r = 0 To MotionFrameStart.Count() - 1 Step 1
            StartIndex = MotionFrameStart(r).Index + "<MotionFrame>".Length
            EndIndex = MotionFrameEnd(r).Index
            StrPart = DataIn.Substring(StartIndex, EndIndex - StartIndex)
            frameDef = New MotionFrameDefinition()
            frameDef = DecodeMotionFrame(StrPart)
            MotionFrames.Add(frameDef)
        Next

    End Function

    Private Function DecodeMotionLocation(ByVal strMotionLocation As String) As MotionLocationDefinition
        Dim result As New MotionLocationDefinition()
        If ((strMotionLocation Is Nothing) OrElse strMotionLocation.Length = 0) Then
            Return result
        End If
        ' Only CR is split on, so each later line keeps a leading LF and its indentation. Both end
        ' up in sVar(0), which is never used as a key.
        Dim data As String() = strMotionLocation.Split(ControlChars.Cr)
        Dim idx As Integer
        result.LocationName = data(0)
        For idx = 1 To data.Length - 1
            Dim tmp As String() = data(idx).Split("=")
            ' Splitting on '(' as well lets "P1.XYZ(1,2,...)" yield the key "xyz". A decimal point
            ' inside the numbers adds further pieces, but sVar(1) is unaffected.
            Dim sVar As String() = tmp(0).Split("."c, "("c)
            Try
                If (sVar.Length >= 2) Then
                    Dim key As String = sVar(1).ToLower().Trim()
                    If (key = "xyz") Then
                        ' InStr is 1-based, so the position of "(" equals the 0-based index of the
                        ' first character after it, and InStr of ")" minus 1 is the 0-based index
                        ' of ")". For "P1.XYZ(1,2,3,4,5,6)", start is 7 and finish is 18, and
                        ' Substring(7, 11) gives "1,2,3,4,5,6". Leading whitespace shifts both
                        ' numbers equally.
                        Dim start As Integer = InStr(tmp(0), "(")
                        Dim finish As Integer = InStr(tmp(0), ")") - 1
                        Dim sArg As String = tmp(0).Substring(start, finish - start)
                        Dim args As String() = sArg.Split(",")
                        result.X = Single.Parse(args(0), CultureInfo.InvariantCulture)
                        result.Y = Single.Parse(args(1), CultureInfo.InvariantCulture)
                        result.Z = Single.Parse(args(2), CultureInfo.InvariantCulture)
                        result.Yaw = Single.Parse(args(3), CultureInfo.InvariantCulture)
                        result.Pitch = Single.Parse(args(4), CultureInfo.InvariantCulture)
                        result.Roll = Single.Parse(args(5), CultureInfo.InvariantCulture)
                    ElseIf (key = "angles") Then
                        Dim start As Integer = InStr(tmp(0), "(")
                        Dim finish As Integer = InStr(tmp(0), ")") - 1
                        Dim sArg As String = tmp(0).Substring(start, finish - start)
                        Dim args As String() = sArg.Split(",")
                        result.Angle01 = Single.Parse(args(0), CultureInfo.InvariantCulture)
                        result.Angle02 = Single.Parse(args(1), CultureInfo.InvariantCulture)
                        result.Angle03 = Single.Parse(args(2), CultureInfo.InvariantCulture)
                        result.Angle04 = Single.Parse(args(3), CultureInfo.InvariantCulture)
                        result.Angle05 = Single.Parse(args(4), CultureInfo.InvariantCulture)
                        result.Angle06 = Single.Parse(args(5), CultureInfo.InvariantCulture)
                        result.Angle07 = Single.Parse(args(6), CultureInfo.InvariantCulture)
                        result.Angle08 = Single.Parse(args(7), CultureInfo.InvariantCulture)
                        result.Angle09 = Single.Parse(args(8), CultureInfo.InvariantCulture)
                        result.Angle10 = Single.Parse(args(9), CultureInfo.InvariantCulture)
                        result.Angle11 = Single.Parse(args(10), CultureInfo.InvariantCulture)
                        result.Angle12 = Single.Parse(args(11), CultureInfo.InvariantCulture)
                    ElseIf (key = "zclearance") Then
                        ' CSng and CInt accept surrounding spaces, so " 50" converts directly.
                        ' They use the current culture, unlike the invariant parsing of XYZ and
                        ' Angles.
                        result.ZClearance = CSng(tmp(1))
                    ElseIf (key = "config") Then
                        result.Config = CInt(tmp(1))
                    ElseIf (key = "zworld") Then
                        If (tmp(1).ToLower().Trim() = "true") Then result.ZWorld = True
                        If (tmp(1).ToLower().Trim() = "false") Then result.ZWorld = False
                    ElseIf (key = "poswrtref") Then
                        ' The stored value is cut at the first '.', so the ".PosWrtRef" suffix
                        ' that EncodeOutput adds is dropped again.
                        Dim data2 As String() = tmp(1).Split(".")
                        result.PosWrtRef = data2(0).Trim()
                    ElseIf (key = "refframe") Then
                        result.RefFrame = tmp(1).Trim()
                    ElseIf (key = "pos") Then
                        result.Pos = tmp(1).Trim()
                    ElseIf (key = "type") Then
                        ' Only the integer is converted, with no range check. 0 gives Cartesian
                        ' and 1 gives Angles.
                        result.Type = CType(CInt(tmp(1)), LocationType)
                    End If
                End If
            Catch ex As Exception
                System.Console.WriteLine(ex.Message)
            End Try
        Next
        Return result
    End Function

    ''' <summary>
    ''' Decodes one profile block in the same way as DecodeMotionLocation, but splits the left side
    ''' only at '.' because profile lines have no argument lists. Keys not listed here are ignored,
    ''' and a failed conversion affects only its own line.
    ''' </summary>
    Private Function DecodeMotionProfile(ByVal strMotionProfile As String) As MotionProfileDefinition
        Dim result As New MotionProfileDefinition()
        If ((strMotionProfile Is Nothing) OrElse strMotionProfile.Length = 0) Then
            Return result
        End If
        Dim data As String() = strMotionProfile.Split(ControlChars.Cr)
        Dim idx As Integer
        result.ProfileName = data(0)
        For idx = 1 To data.Length - 1
            Dim tmp As String() = data(idx).Split("=")
            Dim sVar As String() = tmp(0).Split(".")
            Try
                If (sVar.Length >= 2) Then
                    Dim key As String = sVar(1).ToLower().Trim()
                    If (key = "speed") Then
                        result.Speed = CInt(tmp(1))
                    ElseIf (key = "speed2") Then
                        result.Speed2 = CInt(tmp(1))
                    ElseIf (key = "accel") Then
                        result.Accel = CInt(tmp(1))
                    ElseIf (key = "decel") Then
                        result.Decel = CInt(tmp(1))
                    ElseIf (key = "accelramp") Then
                        result.AccelRamp = CSng(tmp(1))
                    ElseIf (key = "decelramp") Then
                        result.DecelRamp = CSng(tmp(1))
                    ElseIf (key = "straight") Then
                        ' Any text other than "true" (ignoring case and spaces) gives False, so a
                        ' misspelled value turns Straight off rather than keeping the default.
                        If tmp(1).Trim().ToLower() = "true" Then
                            result.Straight = True
                        Else
                            result.Straight = False
                        End If
                    ElseIf (key = "inrange") Then
                        result.InRange = CSng(tmp(1))
                    End If
                End If
            Catch ex As Exception
                System.Console.WriteLine(ex.Message)
            End Try
        Next
        Return result
    End Function

    ''' <summary>
    ''' Decodes one frame block. The keys include the array subscript, such as "palletindex(1)",
    ''' because the left side is split only at '.'. EncodeOutput writes pallet lines only for pallet
    ''' frames, so a plain frame keeps the constructor values of 1 for indices and maximums.
    ''' </summary>
    Private Function DecodeMotionFrame(ByVal strMotionframe As String) As MotionFrameDefinition
        Dim result As New MotionFrameDefinition()
        If ((strMotionframe Is Nothing) OrElse strMotionframe.Length = 0) Then
            Return result
        End If
        Dim data As String() = strMotionframe.Split(ControlChars.Cr)
        Dim idx As Integer
        result.FrameName = data(0)
        For idx = 1 To data.Length - 1
            Dim tmp As String() = data(idx).Split("=")
            Dim sVar As String() = tmp(0).Split(".")
            Try
                If (sVar.Length >= 2) Then
                    Dim key As String = sVar(1).ToLower().Trim()
                    If (key = "palletindex(1)") Then
                        result.PalletIndexRow = CInt(tmp(1))
                    ElseIf (key = "palletindex(2)") Then
                        result.PalletIndexColumn = CInt(tmp(1))
                    ElseIf (key = "palletindex(3)") Then
                        result.PalletIndexLayer = CInt(tmp(1))

                    ElseIf (key = "palletmaxindex(1)") Then
                        result.PalletMaxRows = CInt(tmp(1))
                    ElseIf (key = "palletmaxindex(2)") Then
                        result.PalletMaxColumns = CInt(tmp(1))
                    ElseIf (key = "palletmaxindex(3)") Then
                        result.PalletMaxLayers = CInt(tmp(1))

                    ElseIf (key = "palletpitch(1)") Then
                        result.PalletPitchRow = CSng(tmp(1))
                    ElseIf (key = "palletpitch(2)") Then
                        result.PalletPitchColumn = CSng(tmp(1))
                    ElseIf (key = "palletpitch(3)") Then
                        result.PalletPitchLayer = CSng(tmp(1))

                    ElseIf (key = "palletorder") Then
                        ' The integer is assigned straight into the enum-typed property without a
                        ' range check, and the same is true of the Type line below.
                        result.PalletOrder = CInt(tmp(1))
                    ElseIf (key = "type") Then
                        result.FrameType = CInt(tmp(1))
                    End If
                End If
            Catch ex As Exception
                System.Console.WriteLine(ex.Message)
            End Try
        Next
        Return result
    End Function

    Private Sub tvObjects_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvObjects.AfterSelect
        ' Root nodes clear and disable the grid. Object nodes show the first stored definition
        ' whose name equals the node text, comparing case-sensitively. AddComponent and NameInUse
        ' keep names unique ignoring case, so that match is the node's own object.
        Select Case CType(e.Node.Tag, ObjectType)
            Case ObjectType.MotionLocationRoot, ObjectType.MotionProfileRoot, ObjectType.MotionFrameRoot
                PropertyGrid1.SelectedObject = Nothing
                PropertyGrid1.Enabled = False
                lblSelectedItem.Text = "not selected"
            Case ObjectType.MotionLocation
                Dim moduleDef As MotionLocationDefinition
                PropertyGrid1.Enabled = True
                ' The loop runs over the definition list that matches the node's kind. Setting
                ' SelectedObject hands the live object to the grid, so grid edits change the list
                ' entry directly.
                For Each moduleDef In MotionLocations
                    If moduleDef.LocationName = e.Node.Text Then
                        PropertyGrid1.SelectedObject = moduleDef
                        Exit For
                    End If
                Next
                lblSelectedItem.Text = "MotionLocation: " & moduleDef.LocationName
            Case ObjectType.MotionFrame
                Dim moduleDef As MotionFrameDefinition
                PropertyGrid1.Enabled = True
                For Each moduleDef In MotionFrames
                    If moduleDef.FrameName = e.Node.Text Then
                        PropertyGrid1.SelectedObject = moduleDef
                        Exit For
                    End If
                Next
                lblSelectedItem.Text = "MotionFrame: " & moduleDef.FrameName
            Case ObjectType.MotionProfile
                Dim moduleDef As MotionProfileDefinition
                PropertyGrid1.Enabled = True
                For Each moduleDef In MotionProfiles
                    If moduleDef.ProfileName = e.Node.Text Then
                        PropertyGrid1.SelectedObject = moduleDef
                        Exit For
                    End If
                Next
                lblSelectedItem.Text = "MotionProfile: " & moduleDef.ProfileName
        End Select
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ExecuteAppAction(AppAction.AddComponent)
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        ExecuteAppAction(AppAction.RemoveComponent)
    End Sub

    ''' <summary>
    ''' GplObjectChanged is raised after the record action whether or not the user confirmed or the
    ''' read succeeded.
    ''' </summary>
    Private Sub btnRecord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRecord.Click
        ExecuteAppAction(AppAction.Record)
        RaiseEvent GplObjectChanged()
    End Sub

    ''' <summary>
    ''' Copies the robot's current position into the selected location. A read with data ID 3506
    ''' fills X through Roll for Cartesian locations, and a read with 3504 fills the twelve angles
    ''' for Angles locations. Both use unit 1,1 and array index 0. The values come back
    ''' comma-separated and the set not used is zeroed. The grid is refreshed at the end on every
    ''' path.
    ''' </summary>
    Private Sub RecordLocation()
        If Not GPLCOMM.IsActive Then
            MessageBox.Show("Not Connected")
        Else
            Dim mlDef As MotionLocationDefinition
            Dim match As Boolean = False
            ' After Exit For, mlDef still refers to the matched definition, and the code below
            ' writes into it. The match is case-sensitive on the node text.
            For Each mlDef In MotionLocations
                If mlDef.LocationName = tvObjects.SelectedNode.Text Then
                    match = True
                    Exit For
                End If
            Next
            If (match = False) Then
                MessageBox.Show("Selected object not found", "Unexpected Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                Dim msg As String = "This operation will record the current position of the robot and store the" & ControlChars.CrLf
                msg &= "results in the selected Motion Object." & ControlChars.CrLf & ControlChars.CrLf
                msg &= "Are you sure you want to overwrite the current data ?"
                If MessageBox.Show(msg, "Are You Sure?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    Dim idObj As New TcpGplEdit.Communications.DataIDObj
                    Dim splitVal As String() = Nothing
                    If mlDef.Type = LocationType.Cartesian Then
                        idObj.objDataID = 3506
                        idObj.objDataUnit1 = 1
                        idObj.objDataUnit2 = 1
                        idObj.objArrayIdx = 0
                        GPLCOMM.DataIdGet(idObj)
                        ' A status code of 0 is treated as success. Any other code is shown to the
                        ' user together with its description, and the location is left unchanged.
                        If (idObj.objStatusCode = 0) Then
                            splitVal = idObj.objDataValue.Split(",")
                            ' CSng reads with the current culture. If a value is missing or
                            ' malformed, the exception is swallowed and only the fields assigned
                            ' before the failure have changed. For example, with only three values
                            ' X, Y and Z are updated and Yaw onward keep their old values.
                            Try
                                mlDef.X = CSng(splitVal(0))
                                mlDef.Y = CSng(splitVal(1))
                                mlDef.Z = CSng(splitVal(2))
                                mlDef.Yaw = CSng(splitVal(3))
                                mlDef.Pitch = CSng(splitVal(4))
                                mlDef.Roll = CSng(splitVal(5))
                                mlDef.Angle01 = 0
                                mlDef.Angle02 = 0
                                mlDef.Angle03 = 0
                                mlDef.Angle04 = 0
                                mlDef.Angle05 = 0
                                mlDef.Angle06 = 0
                                mlDef.Angle07 = 0
                                mlDef.Angle08 = 0
                                mlDef.Angle09 = 0
                                mlDef.Angle10 = 0
                                mlDef.Angle11 = 0
                                mlDef.Angle12 = 0
                            Catch
                            End Try
                        Else
                            MessageBox.Show(idObj.objStatusCode & " :" & idObj.objStatusDesc, "Error while recording transformation", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                    Else
                        idObj.objDataID = 3504
                        idObj.objDataUnit1 = 1
                        idObj.objDataUnit2 = 1
                        idObj.objArrayIdx = 0
                        GPLCOMM.DataIdGet(idObj)
                        If (idObj.objStatusCode = 0) Then
                            splitVal = idObj.objDataValue.Split(",")
                            Try
                                mlDef.X = 0
                                mlDef.Y = 0
                                mlDef.Z = 0
                                mlDef.Yaw = 0
                                mlDef.Pitch = 0
                                mlDef.Roll = 0
                                mlDef.Angle01 = CSng(splitVal(0))
                                mlDef.Angle02 = CSng(splitVal(1))
                                mlDef.Angle03 = CSng(splitVal(2))
                                mlDef.Angle04 = CSng(splitVal(3))
                                mlDef.Angle05 = CSng(splitVal(4))
                                mlDef.Angle06 = CSng(splitVal(5))
                                mlDef.Angle07 = CSng(splitVal(6))
                                mlDef.Angle08 = CSng(splitVal(7))
                                mlDef.Angle09 = CSng(splitVal(8))
                                mlDef.Angle10 = CSng(splitVal(9))
                                mlDef.Angle11 = CSng(splitVal(10))
                                mlDef.Angle12 = CSng(splitVal(11))
                            Catch
                            End Try
                        Else
                            MessageBox.Show(idObj.objStatusCode & " :" & idObj.objStatusDesc, "Error while recording transformation", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                    End If
                End If
            End If
        End If
        ' The objects in the grid were changed directly rather than through the grid, so a refresh
        ' is needed for the new values to show.
        PropertyGrid1.Refresh()

    End Sub

    ''' <summary>
    ''' Recomputes which actions apply to the given node: Record only for a location while GPLCOMM
    ''' is connected, Add for any node, and Remove only for an object node. Everything starts
    ''' disabled, so a Nothing node leaves all three off. The menu items copy the button states.
    ''' </summary>
    Private Sub SetConditionals(ByVal tvNode As TreeNode)
        btnRecord.Enabled = False
        btnAdd.Enabled = False
        btnRemove.Enabled = False

        If Not tvNode Is Nothing Then
            Select Case CType(tvNode.Tag, ObjectType)
                Case ObjectType.MotionLocation
                    ' The connection is checked only when this runs, on a click or mouse-down, so
                    ' the Record button does not follow later connection changes until the next
                    ' click.
                    If GPLCOMM.IsActive Then
                        btnRecord.Enabled = True
                    End If
                    btnAdd.Enabled = True
                    btnRemove.Enabled = True
                Case ObjectType.MotionLocationRoot, ObjectType.MotionProfileRoot, ObjectType.MotionFrameRoot
                    btnAdd.Enabled = True
                    btnRemove.Enabled = False
                Case ObjectType.MotionProfile, ObjectType.MotionFrame
                    btnAdd.Enabled = True
                    btnRemove.Enabled = True
                Case Else
                    btnRecord.Enabled = False
                    btnAdd.Enabled = False
                    btnRemove.Enabled = False
            End Select
        End If
        RecordMenuItem.Enabled = btnRecord.Enabled
        AddMenuItem.Enabled = btnAdd.Enabled
        RemoveMenuItem.Enabled = btnRemove.Enabled
    End Sub

    '***RemoveComponent
    '[Purpose]          Remove the selected item from the MotionObject component
    Private Sub RemoveComponent()
        Dim tvNode As TreeNode
        Dim tvType As New ObjectType
        tvType = CType(tvObjects.SelectedNode.Tag, ObjectType)
        tvNode = tvObjects.SelectedNode
        Select Case tvType
            Case ObjectType.MotionLocation
                Dim storedData As MotionLocationDefinition
                For Each storedData In MotionLocations
                    If tvNode.Text = storedData.LocationName Then
                        ' The method leaves immediately after removing, because changing an
                        ' ArrayList during For Each would make the next step of the enumerator
                        ' throw.
                        MotionLocations.Remove(storedData)
                        tvObjects.Nodes.Remove(tvNode)
                        RaiseEvent GplObjectChanged()
                        Exit Sub
                    End If
                Next
            Case ObjectType.MotionFrame
                Dim storedData As MotionFrameDefinition
                For Each storedData In MotionFrames
                    If tvNode.Text = storedData.FrameName Then
                        MotionFrames.Remove(storedData)
                        tvObjects.Nodes.Remove(tvNode)
                        RaiseEvent GplObjectChanged()
                        Exit Sub
                    End If
                Next
            Case ObjectType.MotionProfile
                Dim storedData As MotionProfileDefinition
                For Each storedData In MotionProfiles
                    If tvNode.Text = storedData.ProfileName Then
                        MotionProfiles.Remove(storedData)
                        tvObjects.Nodes.Remove(tvNode)
                        RaiseEvent GplObjectChanged()
                        Exit Sub
                    End If
                Next
        End Select
    End Sub

    '***AddComponent
    '[Purpose]          Add a new MotionObject to the selected component
    Private Sub AddComponent()
        Dim tvType As ObjectType
        tvType = CType(tvObjects.SelectedNode.Tag, ObjectType)
        Select Case (tvType)
            Case (ObjectType.MotionLocationRoot)
AddLocation:
                Dim dlgAdd As New dlgPrompt
                dlgAdd.GplSetTitle = "Enter Motion Block name:"
                If dlgAdd.ShowDialog() = DialogResult.OK Then
                    Dim storedData As MotionLocationDefinition
                    For Each storedData In MotionLocations
                        ' The comparison ignores case, matching NameInUse. Tree lookups elsewhere
                        ' compare case-sensitively and rely on names being unique here.
                        If (storedData.LocationName.ToLower() = dlgAdd.GplAskUser.ToLower()) Then
                            MessageBox.Show("The specified name already exists and cannot be used.  Please specify a unique name.", "Name Already Exists", MessageBoxButtons.OK)
                            Exit Sub
                        End If
                    Next
                    Dim newData As New MotionLocationDefinition
                    newData.LocationName = dlgAdd.GplAskUser
                    MotionLocations.Add(newData)
                    Dim tvNode As New TreeNode
                    tvNode.Tag = ObjectType.MotionLocation
                    tvNode.Text = newData.LocationName
                    tvNode.SelectedImageIndex = 6
                    tvNode.ImageIndex = 6
                    ' SelectedNode is still the root at this point, because the child branch below
                    ' changed it before jumping to this label.
                    tvObjects.SelectedNode.Nodes.Add(tvNode)
                    ' Selecting the new node raises AfterSelect, which puts the new default-valued
                    ' object into the grid for editing.
                    tvObjects.SelectedNode = tvNode
                    tvNode.ExpandAll()
                    RaiseEvent GplObjectChanged()
                End If
            Case (ObjectType.MotionLocation)
                ' Moving the selection to the parent first is what makes the shared code below add
                ' the new node to the root and not under a sibling.
                tvObjects.SelectedNode = tvObjects.SelectedNode.Parent
                GoTo AddLocation
            Case (ObjectType.MotionFrameRoot)
AddFrame:
                Dim dlgAdd As New dlgPrompt
                dlgAdd.GplSetTitle = "Enter Motion Frame name:"
                If dlgAdd.ShowDialog() = DialogResult.OK Then
                    Dim storedData As MotionFrameDefinition
                    For Each storedData In MotionFrames
                        If (storedData.FrameName.ToLower() = dlgAdd.GplAskUser.ToLower()) Then
                            MessageBox.Show("The specified name already exists and cannot be used.  Please specify a unique name.", "Name Already Exists", MessageBoxButtons.OK)
                            Exit Sub
                        End If
                    Next
                    Dim newData As New MotionFrameDefinition
                    newData.FrameName = dlgAdd.GplAskUser
                    MotionFrames.Add(newData)
                    Dim tvNode As New TreeNode
                    tvNode.Tag = ObjectType.MotionFrame
                    tvNode.Text = newData.FrameName
                    tvNode.SelectedImageIndex = 5
                    tvNode.ImageIndex = 5
                    tvObjects.SelectedNode.Nodes.Add(tvNode)
                    tvObjects.SelectedNode = tvNode
                    tvNode.ExpandAll()
                    RaiseEvent GplObjectChanged()
                End If
            Case (ObjectType.MotionFrame)
                tvObjects.SelectedNode = tvObjects.SelectedNode.Parent
                GoTo AddFrame

            Case (ObjectType.MotionProfileRoot)
AddProfile:
                Dim dlgAdd As New dlgPrompt
                dlgAdd.GplSetTitle = "Enter Motion Profile name:"
                If dlgAdd.ShowDialog() = DialogResult.OK Then
                    Dim storedData As MotionProfileDefinition
                    For Each storedData In MotionProfiles
                        If (storedData.ProfileName.ToLower() = dlgAdd.GplAskUser.ToLower()) Then
                            MessageBox.Show("The specified name already exists and cannot be used.  Please specify a unique name.", "Name Already Exists", MessageBoxButtons.OK)
                            Exit Sub
                        End If
                    Next
                    Dim newData As New MotionProfileDefinition
                    newData.ProfileName = dlgAdd.GplAskUser
                    MotionProfiles.Add(newData)
                    Dim tvNode As New TreeNode
                    tvNode.Tag = ObjectType.MotionProfile
                    tvNode.Text = newData.ProfileName
                    tvNode.SelectedImageIndex = 3
                    tvNode.ImageIndex = 3
                    tvObjects.SelectedNode.Nodes.Add(tvNode)
                    tvObjects.SelectedNode = tvNode
                    tvNode.ExpandAll()
                    RaiseEvent GplObjectChanged()
                End If
            Case (ObjectType.MotionProfile)
                tvObjects.SelectedNode = tvObjects.SelectedNode.Parent
                GoTo AddProfile
        End Select
    End Sub

    ''' <summary>
    ''' Generates the GPL module text from the three lists: a header, one Public declaration per
    ''' object, then an Init sub with one block per object. Each block is framed by commented
    ''' "'&lt;Kind&gt;Name" and "'&lt;/Kind&gt;" lines, which GetObjectBlocks looks for to read the
    ''' text back. Blocks come in list order: all locations, then profiles, then frames.
    ''' </summary>
    Private Function EncodeOutput(ByVal moduleName As String) As String
        Dim data As String = ""
        data = "'GPL Generated Code.  Please do not manually edit" & ControlChars.CrLf
        ' Now is formatted with the current culture, so the header changes on every call.
        data = data & "'Created: " & Now & ControlChars.CrLf
        data = data & "'" & ControlChars.CrLf
        ' If no module name has been given through GplText yet, the name is Nothing and this line
        ' becomes just "Module ".
        data = data & "Module " & moduleName & ControlChars.CrLf
        Dim cli As MotionLocationDefinition
        For Each cli In MotionLocations
            data = data & "  Public " & cli.LocationName & " As Location" & ControlChars.CrLf
        Next
        Dim cpr As MotionProfileDefinition
        For Each cpr In MotionProfiles
            data = data & "  Public " & cpr.ProfileName & " As Profile" & ControlChars.CrLf
        Next
        Dim crf As MotionFrameDefinition
        For Each crf In MotionFrames
            data = data & "  Public " & crf.FrameName & " as RefFrame" & ControlChars.CrLf
        Next
        data = data & ControlChars.CrLf

        data = data & "  Public Sub Init" & ControlChars.CrLf
        For Each cli In MotionLocations
            ' The object name must follow the tag directly on this line, because the decoder takes
            ' the first line of each block as the name.
            data = data & "    '<MotionLocation>" & cli.LocationName & ControlChars.CrLf
            data = data & "    " & cli.LocationName & " = New Location " & ControlChars.CrLf
            ' Only the coordinate set matching Type is written, together with its Type line. The
            ' other set is not kept in the text and reads back as zeros.
            If (cli.Type = LocationType.Angles) Then
                data = data & "    " & cli.LocationName & ".Type = 1" & ControlChars.CrLf
                ' The angles are written in invariant culture in Angle01 to Angle12 order, the
                ' order DecodeMotionLocation reads them back. For example, a joint value of 12.5
                ' is written as "12.5" even where the current culture uses a comma.
                data = data & "    " & cli.LocationName & ".Angles(" & cli.Angle01.ToString(CultureInfo.InvariantCulture) & "," & cli.Angle02.ToString(CultureInfo.InvariantCulture) & "," & cli.Angle03.ToString(CultureInfo.InvariantCulture) & "," & _
                                    cli.Angle04.ToString(CultureInfo.InvariantCulture) & "," & cli.Angle05.ToString(CultureInfo.InvariantCulture) & "," & cli.Angle06.ToString(CultureInfo.InvariantCulture) & "," & cli.Angle07.ToString(CultureInfo.InvariantCulture) & "," & _
                                    cli.Angle08.ToString(CultureInfo.InvariantCulture) & "," & cli.Angle09.ToString(CultureInfo.InvariantCulture) & "," & cli.Angle10.ToString(CultureInfo.InvariantCulture) & "," & cli.Angle11.ToString(CultureInfo.InvariantCulture) & "," & _
                                    cli.Angle12.ToString(CultureInfo.InvariantCulture) & ")" & ControlChars.CrLf
            Else
                data = data & "    " & cli.LocationName & ".Type = 0" & ControlChars.CrLf
                data = data & "    " & cli.LocationName & ".XYZ(" & cli.X.ToString(CultureInfo.InvariantCulture) & "," & cli.Y.ToString(CultureInfo.InvariantCulture) & "," & cli.Z.ToString(CultureInfo.InvariantCulture) & "," & _
                                cli.Yaw.ToString(CultureInfo.InvariantCulture) & "," & cli.Pitch.ToString(CultureInfo.InvariantCulture) & "," & cli.Roll.ToString(CultureInfo.InvariantCulture) & ")" & ControlChars.CrLf
            End If
            data = data & "    " & cli.LocationName & ".ZWorld = " & cli.ZWorld.ToString() & ControlChars.CrLf
            ' ZClearance uses the current culture, and DecodeMotionLocation reads it back with
            ' CSng in the current culture.
            data = data & "    " & cli.LocationName & ".ZClearance = " & cli.ZClearance.ToString() & ControlChars.CrLf
            ' Pos, PosWrtRef and RefFrame are omitted when empty, so reading the text back leaves
            ' them at their "" defaults.
            If (cli.Pos.Length > 0) Then
                data = data & "    " & cli.LocationName & ".Pos = " & cli.Pos.ToString() & ControlChars.CrLf
            End If
            If (cli.PosWrtRef.Length > 0) Then
                ' Only the referenced object's name is stored, so the ".PosWrtRef" suffix is added
                ' here and stripped again on decode.
                data = data & "    " & cli.LocationName & ".PosWrtRef = " & cli.PosWrtRef & ".PosWrtRef" & ControlChars.CrLf
            End If
            If (cli.RefFrame.Length > 0) Then
                data = data & "    " & cli.LocationName & ".RefFrame = " & cli.RefFrame & ControlChars.CrLf
            End If
            data = data & "    " & cli.LocationName & ".Config = " & cli.Config.ToString() & ControlChars.CrLf
            data = data & "    '</MotionLocation>" & ControlChars.CrLf & ControlChars.CrLf
        Next

        For Each cpr In MotionProfiles
            data = data & "    '<MotionProfile>" & cpr.ProfileName & ControlChars.CrLf
            data = data & "    " & cpr.ProfileName & " = New Profile" & ControlChars.CrLf
            ' Profile values are all written with current-culture ToString, matching the CInt and
            ' CSng parsing in DecodeMotionProfile.
            data = data & "    " & cpr.ProfileName & ".Speed = " & cpr.Speed.ToString() & ControlChars.CrLf
            data = data & "    " & cpr.ProfileName & ".Speed2 = " & cpr.Speed2.ToString() & ControlChars.CrLf
            data = data & "    " & cpr.ProfileName & ".Accel = " & cpr.Accel.ToString() & ControlChars.CrLf
            data = data & "    " & cpr.ProfileName & ".Decel = " & cpr.Decel.ToString() & ControlChars.CrLf
            data = data & "    " & cpr.ProfileName & ".AccelRamp = " & cpr.AccelRamp.ToString() & ControlChars.CrLf
            data = data & "    " & cpr.ProfileName & ".DecelRamp = " & cpr.DecelRamp.ToString() & ControlChars.CrLf
            data = data & "    " & cpr.ProfileName & ".Straight = " & cpr.Straight.ToString() & ControlChars.CrLf
            data = data & "    " & cpr.ProfileName & ".InRange = " & cpr.InRange.ToString() & ControlChars.CrLf
            data = data & "    '</MotionProfile>" & ControlChars.CrLf & ControlChars.CrLf
        Next

        For Each crf In MotionFrames
            data = data & "    '<MotionFrame>" & crf.FrameName & ControlChars.CrLf
            data = data & "    " & crf.FrameName & " = New RefFrame" & ControlChars.CrLf
            ' The enum is written as its integer, 0 or 1, which DecodeMotionFrame converts back
            ' with CInt.
            data = data & "    " & crf.FrameName & ".Type = " & CType(crf.FrameType, Integer).ToString() & ControlChars.CrLf
            ' Pallet index, maximum, pitch and order lines are written only for pallet frames. A
            ' plain frame's pallet settings are therefore not saved, and they come back as
            ' constructor defaults.
            If (crf.FrameType = FrameType.PalletFrame) Then
                data = data & "    " & crf.FrameName & ".PalletIndex(1) = " & crf.PalletIndexRow.ToString() & ControlChars.CrLf
                data = data & "    " & crf.FrameName & ".PalletIndex(2) = " & crf.PalletIndexColumn.ToString() & ControlChars.CrLf
                data = data & "    " & crf.FrameName & ".PalletIndex(3) = " & crf.PalletIndexLayer.ToString() & ControlChars.CrLf
                data = data & "    " & crf.FrameName & ".PalletMaxIndex(1) = " & crf.PalletMaxRows.ToString() & ControlChars.CrLf
                data = data & "    " & crf.FrameName & ".PalletMaxIndex(2) = " & crf.PalletMaxColumns.ToString() & ControlChars.CrLf
                data = data & "    " & crf.FrameName & ".PalletMaxIndex(3) = " & crf.PalletMaxLayers.ToString() & ControlChars.CrLf
                data = data & "    " & crf.FrameName & ".PalletPitch(1) = " & crf.PalletPitchRow.ToString() & ControlChars.CrLf
                data = data & "    " & crf.FrameName & ".PalletPitch(2) = " & crf.PalletPitchColumn.ToString() & ControlChars.CrLf
                data = data & "    " & crf.FrameName & ".PalletPitch(3) = " & crf.PalletPitchLayer.ToString() & ControlChars.CrLf
                data = data & "    " & crf.FrameName & ".PalletOrder = " & CType(crf.PalletOrder, Integer).ToString() & ControlChars.CrLf
            End If
            data = data & "    '</MotionFrame>" & ControlChars.CrLf & ControlChars.CrLf
        Next
        data = data & "  End Sub " & ControlChars.CrLf
        data = data & "End Module " & ControlChars.CrLf
        Return data
    End Function

    ''' <summary>
    ''' Runs after the grid has already stored the new value in the selected object. Renames are
    ''' checked for uniqueness and mirrored into the tree node text. A Type change updates the node
    ''' image. GplObjectChanged is raised for any accepted edit.
    ''' </summary>
    Private Sub PropertyGrid1_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles PropertyGrid1.PropertyValueChanged
        Console.WriteLine(e.ChangedItem)
        ' The grid item's label is the property name, so these cases are matched by property name.
        ' "Type" can only come from a location, because frames use FrameType and profiles have no
        ' Type property.
        Select Case e.ChangedItem.Label.ToString()
            Case "LocationName", "ProfileName", "FrameName"
                ' MotionFrames is the fallback for "FrameName", and the next two lines switch to
                ' the list that matches the edited name property.
                Dim items As ArrayList = MotionFrames
                If e.ChangedItem.Label.ToString() = "LocationName" Then items = MotionLocations
                If e.ChangedItem.Label.ToString() = "ProfileName" Then items = MotionProfiles
                If NameInUse(items, PropertyGrid1.SelectedObject, e.ChangedItem.PropertyDescriptor, CStr(e.ChangedItem.Value)) Then
                    ' On a clash the old value is written back through the same property
                    ' descriptor and the method returns early, so neither the node text nor
                    ' GplObjectChanged change.
                    e.ChangedItem.PropertyDescriptor.SetValue(PropertyGrid1.SelectedObject, e.OldValue)
                    PropertyGrid1.Refresh()
                    MessageBox.Show("The specified name already exists and cannot be used.  Please specify a unique name.", "Name Already Exists", MessageBoxButtons.OK)
                    Exit Sub
                End If
                ' The node text must follow the new name, or later lookups by node text
                ' (selection, remove, record) would no longer find this object.
                tvObjects.SelectedNode.Text = CStr(e.ChangedItem.Value)
            Case "Type"
                Dim dlgResult As New DialogResult
                ' The message is informational only. Nothing is reset here, but EncodeOutput
                ' writes only the coordinate set that matches the new Type.
                dlgResult = MessageBox.Show("Warning, changing the coordinate type will reset the current values when saved.", "Warning", MessageBoxButtons.OK)
                ' 0 is LocationType.Cartesian, which uses image 6. Angles uses image 1, the same
                ' as in InitTreeView.
                If (e.ChangedItem.Value = 0) Then
                    tvObjects.SelectedNode.ImageIndex = 6
                    tvObjects.SelectedNode.SelectedImageIndex = 6
                Else
                    tvObjects.SelectedNode.ImageIndex = 1
                    tvObjects.SelectedNode.SelectedImageIndex = 1
                End If
        End Select

        RaiseEvent GplObjectChanged()
    End Sub

    ''' <summary>
    ''' Returns True when any other item in the list has the same value for the given property,
    ''' ignoring case. Reading through the PropertyDescriptor lets one routine serve all three
    ''' object types. "Is" compares references, so the object being edited is skipped. For example,
    ''' renaming "P2" to "p1" while "P1" exists returns True.
    ''' </summary>
    Private Function NameInUse(ByVal items As ArrayList, ByVal owner As Object, ByVal prop As System.ComponentModel.PropertyDescriptor, ByVal name As String) As Boolean
        Dim item As Object
        For Each item In items
            If (Not item Is owner) AndAlso String.Compare(CStr(prop.GetValue(item)), name, True) = 0 Then Return True
        Next
        Return False
    End Function


#End Region

    Private Sub AddMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddMenuItem.Click
        ExecuteAppAction(AppAction.AddComponent)
    End Sub

    Private Sub RemoveMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveMenuItem.Click
        ExecuteAppAction(AppAction.RemoveComponent)
    End Sub

    ''' <summary>
    ''' As with the Record button, the change event is raised even when recording was cancelled or
    ''' failed.
    ''' </summary>
    Private Sub RecordMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RecordMenuItem.Click
        ExecuteAppAction(AppAction.Record)
        RaiseEvent GplObjectChanged()
    End Sub

    '*** MouseDown
    '[Purpose]      Allows dropdown menus to work over context items
    Private Sub tvObjects_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvObjects.MouseDown
        ' Selecting the node under the pointer on any mouse button lets the context menu act on
        ' the item that was right-clicked. Clicking empty space sets the selection to Nothing.
        tvObjects.SelectedNode = tvObjects.GetNodeAt(e.X, e.Y)
        ' Only the empty-space case updates the button states here. Clicks on a node are handled
        ' by the Click handler.
        If (tvObjects.SelectedNode Is Nothing) Then
            SetConditionals(tvObjects.SelectedNode)
        End If
    End Sub

    Private Sub tvObjects_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvObjects.Click
        SetConditionals(tvObjects.SelectedNode)
    End Sub

    ''' <summary>
    ''' A single dialog instance is created with the control and reused for every view of the code.
    ''' </summary>
    Dim dlgShow As New dlgViewCode()
    Dim dlgIsVisible As Boolean = False
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        If (dlgIsVisible) Then Exit Sub
        ' Going through the default property regenerates the text from the current lists, using
        ' the module name stored by the last read or write of GplText.
        dlgShow.GplSetdata(FormatWithNumbers(Me.GplText(moduleName)))
        dlgShow.ShowDialog()
    End Sub

    ''' <summary>
    ''' False means the panels are stacked top and bottom, and True means they are side by side.
    ''' Each click flips the layout and the flag.
    ''' </summary>
    Dim disToggle As Boolean = False
    Private Sub btnToggle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnToggle.Click
        If (disToggle = False) Then
            ' Panel1 takes half the control's width, with the splitter docked on the same side so
            ' it sits between the two panels, and Panel2 fills the rest. The division yields a
            ' Double that CType rounds to even, so a width of 801 gives 400.
            Panel1.Dock = DockStyle.Left
            Panel1.Width = CType(Me.Width / 2, Integer)
            Splitter1.Dock = DockStyle.Left
            Panel2.Dock = DockStyle.Fill
            disToggle = True
        Else
            ' Half the control's height goes to Panel1 on top, and the splitter and Panel2 follow
            ' it in the same way as in the side-by-side layout.
            Panel1.Dock = DockStyle.Top
            Panel1.Height = CType(Me.Height / 2, Integer)
            Splitter1.Dock = DockStyle.Top
            Panel2.Dock = DockStyle.Fill
            disToggle = False
        End If
    End Sub
End Class
