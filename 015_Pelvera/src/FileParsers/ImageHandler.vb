' Wraps one GDI+ Bitmap loaded from a file path and exposes the property items embedded in it
' (EXIF and TIFF-style metadata) as typed properties, along with a few whole-image edits. A read
' goes from a property getter through IsPropertyDefined and a typed GetProperty* helper to an
' Access_* decoder, which turns the leading bytes of PropertyItem.Value into a number, a rational
' or ASCII text. Enum-typed getters then map that number onto one of the nested enumerations, and
' return the NA member when the tag is absent. A write goes through a SetProperty* method: it
' reuses the bitmap's first property item as a template, fills in the id, type, length and bytes,
' attaches the item, and saves the whole bitmap at once, usually to FileInfo.FullName. Every
' member works on the shared _ImageBitmap, so the constructor must have loaded it first, and
' Dispose releases it.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports Pelvera.DocKIT.Core.Logging

Namespace FileParsers

    ''' <summary>
    ''' Implements IDisposable because the Bitmap holds unmanaged GDI+ resources, and an image
    ''' loaded with FromFile keeps its file open until it is disposed.
    ''' </summary>
    Friend Class ImageHandler
        Implements IDisposable


#Region "Enumerations"

        ''' <summary>
        ''' Enumerates the TagNames supported for Metadata embedding
        ''' </summary>
        ''' <remarks></remarks>
        Public Enum TagNames
            '0x010e
            ImageDescription = 270
            ''' <summary>
            ''' Each member's value is a property id. The getters look it up in
            ''' Bitmap.PropertyIdList, and the setters write it into PropertyItem.Id; the hex notes
            ''' beside some members give the same ids in hexadecimal.
            ''' </summary>
            EquipmentModel = 272
            EquipmentMake = 271
            ResolutionX = 282
            ResolutionY = 283
            ResolutionUnit = 296
            DateLastModified = 306
            CreationSoftware = 305
            Copyright = 33432
            FlashMode = 37385
            MeteringMode = 37383
            ShutterSpeed = 37377
            ColorRepresentation = 40961
            LightSource = 37384
            Fnumber = 33437
            ExposureTime = 33434
            FocalLength = 37386
            Orientation = 274
            ExposureProgram = 34850

            DateTimeOrig = 36867
            ISOSpeed = 34855
            Gamma = 769
            Version = 36864
            WhitePoint = 318

            PrintFlags = 20485
            PrintFlagsVersion = 20486
            PrintFlagsBleedWidthScale = 20489
            PrintFlagsBleedWidth = 20488

            Compression = 259

            PhotometricInterp = 262

            '   0x0320
            ImageTitle = 800
            PageName = 285
            Artist = 315
            ''' <summary>
            ''' Description has the same value, 270, as ImageDescription, so both names refer to one
            ''' tag and a write through either replaces the same item.
            ''' </summary>
            Description = 270
            DocumentName = 269

            '   0x9206
            SubjectDistance = 37382

            '   0x9202
            LensAperture = 37378

            '   0x9286 
            UserComment = 37510

            '   0x0129
            PageNumber = 297


            '   0x9004
            DTDigitized = 36868

            '   0xa214
            SubjectLocation = 41492

            '   0xa217
            SensingMethod = 41495

            BitsPerSample = 258
            SamplesPerPixel = 277
            PlanarConfig = 284

            CompBPP = 37122       '0x9102

            ExposureBias = 37380     '0x9204

            PrimaryChromaticities = 319      '0x013f

            Brightness = 37379      ' 0x9203

            ExposureIndex = 41493     '0xa215

            DTSubsec = 37520      ' 0x9290

            ICCProfileDescriptor = 770      ' 0x0302

            PixXDim = 40962      '0xa002

            PixYDim = 40963      '0xa003

            FileSource = 41728      '0xa300


            ThreshHolding = 263      ' 0x0107

            ThumbnailWidth = 20499      ' 0x5013

            ThumbnailHeight = 20500      ' 0x5014

            ThumbnailFormat = 20498      ' 0x5012

            ThumbnailResolutionX = 20525      ' 0x502d

            ThumbnailResolutionY = 20526      ' 0x502e

            ThumbnailResolutionUnit = 20528      ' 0x5030

            ThumbnailCompression = 20515      ' 0x5023

            ThumbnailWhitePoint = 20533      ' 0x5035

            ThumbnailPrimaryChromaticities = 20534
            ThumbnailYCbCrCoefficients = 20535
            ThumbnailRefBlackWhite = 20538
            ThumbnailColorDepth = 20501
            ThumbnailSize = 20504
            ThumbnailCompressedSize = 20505
            ThumbnailImageDescription = 20517
            ThumbnailSoftwareUsed = 20530
            ThumbnailEquipMake = 20518
            ThumbnailEquipModel = 20519
            ThumbnailStripOffsets = 20520
            ThumbnailOrientation = 20521
            ThumbnailPlanes = 20502
            ThumbnailBitsPerSample = 20514
            ThumbnailPhotometricInterp = 20516
            ThumbnailSamplesPerPixel = 20522
            ThumbnailRowsPerStrip = 20523
            ThumbnailStripBytesCount = 20524
            ThumbnailPlanarConfig = 20527
            ThumbnailTransferFunction = 20529
            ThumbnailYCbCrSubsampling = 20536
            ThumbnailYCbCrPositioning = 20537
            ThumbnailRawBytes = 20503
            ThumbnailData = 20507

            DTOrigSS = 37521 '   0x9291
            DTDigSS = 37522 '   0x9292
            YCbCrCoefficients = 529
            YCbCrPositioning = 531
            YCbCrSubsampling = 530
            REFBlackWhite = 532
            InkSet = 332
            InkNames = 333
            NumberOfInks = 334

            '   Other properties
            JPEGInterFormat = 513
            JPEGInterLength = 514
            JPEGQuality = 20496
            JPEGQTables = 519
            Predictor = 317
            TransferFunction = 301
            FlashEnergy = 41483
            MaxAperture = 37381
            FrameDelay = 20736
            ImageWidth = 256
            FreeOffset = 288
            FreeByteCounts = 289
            PrintFlagsCrop = 20487
            GpsIFD = 34853
            Interop = 40965 '    0xa005
            XPosition = 286
            YPosition = 287
            JPEGProc = 512
            JPEGRestartInterval = 515
            JPEGLosslessPredictors = 517
            JPEGPointTransforms = 518
            PixelUnit = 20752
            PixelPerUnitX = 20753
            PixelPerUnitY = 20754
            ResolutionXLengthUnit = 20483
            ResolutionYLengthUnit = 20484
            HostComputer = 316
            StripOffsets = 273
            SRGBRenderingIntent = 771
            RowsPerStrip = 278
            StripBytesCount = 279
            TargetPrinter = 337
            CellHeight = 265
            CellWidth = 264
            ''' <summary>
            ''' ColorSpace shares 40961 with ColorRepresentation; the ColorRepresentation and
            ''' ColorSpace properties read that one tag and map it onto two different enums.
            ''' </summary>
            ColorSpace = 40961
            CompConfig = 37121 ' 0x9101
            SpatialFR = 41484 ' 0xa20c
            ICCProfile = 34675     '   0x8773
            FocalXRes = 41486
            FocalYRes = 41487
            ColorMap = 320
            SpectralSense = 34852 '    0x8824
            FocalResUnit = 41488 '   0xa210
            LoopCount = 20737
            HalftoneDegree = 20492
            HalftoneHints = 321
            HalftoneLPI = 20490
            HalftoneLPIUnit = 20491
            HalftoneShape = 20493
            HalftoneMisc = 20494
            HalftoneScreen = 20495
            TileWidth = 322
            TileLength = 323
            TileOffset = 324
            JPEGACTables = 521
            JPEGDCTables = 520
            TileByteCounts = 325
            GrayResponseCurve = 291
            GrayResponseUnit = 290

            NewSubfileType = 254
            SubfileType = 255
            ExtraSamples = 338
            SampleFormatCount = 339
            FillOrder = 266

            T4Option = 292
            T6Option = 293
            MinSampleValue = 280
            MaxSampleValue = 281

            '   GPS related Property
            GpsVer = &H0 '   0x0000
            ''' <summary>
            ''' GPS ids are small numbers starting at 0. They are looked up in the same
            ''' PropertyIdList as every other id, and they do not clash with the other members here
            ''' because every non-GPS id in this enum is 254 or more.
            ''' </summary>
            GpsLatitude = &H2  '   0x0002
            GpsLatitudeRef = &H1 '   0x0001
            GpsLongitude = &H4 '   0x0004
            GpsLongitudeRef = &H3 '   0x0003
            GpsAltitude = &H6 '   0x0006
            GpsAltitudeRef = &H5 '  0x0005
            GpsDestBear = &H18 '   0x0018
            GpsDestDist = &H1A '   0x001A
            GpsSpeed = &HD '   0x000D
            GpsTrack = &HF '   0x000F
            GpsImgDir = &H11 '   0x0011
            GpsGpsTime = &H7 '   0x0007
            GpsGpsSatellites = 8 '0x0008
            GpsGpsStatus = 9 ' 0x0009
            GpsGpsMeasureMode = 10 ' 0x000A
            GpsGpsDop = &HB ' 0x000b
            GpsSpeedRef = &HC ' 0x000C
            GpsTrackRef = &HE '0x000e
            GpsImgDirRef = &H10 '0x0010
            GpsMapDatum = &H12 '0x0012
            GpsDestLatRef = &H13 '0x0013
            GpsDestLat = &H14 '0x0014
            GpsDestLongRef = &H15 '0x0015
            GpsDestLong = &H16 '0x0016
            GpsDestBearRef = &H17 '0x0017
            GpsDestDistRef = &H19 '0x0019


            ''' <summary>
            ''' These two ids are read back only as raw byte arrays, by the Luminance and
            ''' chrominance properties.
            ''' </summary>
            LuminanceTable = 20624 '0x5090
            ChrominanceTable = 20625 '0x5091
        End Enum

        ''' <summary>
        ''' Enumerates properties values types for Metadata embedding
        ''' </summary>
        ''' <remarks></remarks>
        Public Enum ImageTypes As Short
            ''' <summary>
            ''' Values match the PropertyItem.Type codes. The enum is declared As Short so it can be
            ''' assigned straight to PropertyItem.Type, which is a Short. The setters in this class
            ''' write AsciiString, UnsignedShort, UnsignedLong, UnsignedRational, SignedRational and
            ''' Undefined.
            ''' </summary>
            UnsignedByte = 1
            AsciiString = 2
            UnsignedShort = 3
            UnsignedLong = 4
            UnsignedRational = 5
            SignedByte = 6
            Undefined = 7
            SignedShort = 8
            SignedLong = 9
            SignedRational = 10
            SingleFloat = 11
            DoubleFloat = 12
        End Enum

        ''' <summary>Defines all possible colour representations for 
        ''' images stored in PNG format.
        ''' </summary>
        ''' <remarks></remarks>
        Public Enum ColorRepresentations As UShort
            ''' <summary>
            ''' ColorRepresentation returns NA (256) when tag 0xA001 is absent, and Uncaliberated
            ''' for any stored value that matches no member. So a stored 255 and an unmatched value
            ''' such as 65535 come out the same.
            ''' </summary>
            sRGB = 1
            Uncaliberated = 255
            NA = 256
        End Enum

        ''' <summary>Defines all possible file sources for 
        ''' images stored in EXIF format.
        ''' </summary>
        ''' <remarks></remarks>
        Public Enum FileSources As Integer
            ''' <summary>
            ''' Read through GetPropertyInteger, which takes only the first byte of the item, so a
            ''' value read from a file never exceeds 255; NA (0x100) only marks a missing tag.
            ''' </summary>
            DigitalImage = &H3
            unknown = &HFF
            NA = &H100
        End Enum

        ''' <summary>Enumerates Sensor methods in the EXIF tags.</summary>
        ''' <remarks></remarks>
        Public Enum SensingMethods As UShort
            ''' <summary>
            ''' There is no member for 6, so a stored 6 falls through to Reserved, like any other
            ''' unmatched value; NA means the tag is absent.
            ''' </summary>
            Notdefined = 1
            Onechip = 2
            Twochip = 3
            Threechip = 4
            Colorsequential = 5
            Trilinear = 7
            ColorSequentialLinear = 8
            Reserved = 255
            NA = 256
        End Enum

        ''' <summary>Enumerates the SRGB rendering intents for PNG files.</summary>
        ''' <remarks></remarks>
        Public Enum SRGBRenderingIntents As Byte
            ''' <summary>
            ''' Declared As Byte to match GetPropertyByte. There is no NA member, and the getter
            ''' does not check for the tag, so a missing tag reads as the default 0 and comes back
            ''' as PerceptualIntent.
            ''' </summary>
            PerceptualIntent = 0
            RelativeColorimetricIntent = 1
            SaturationIntent = 2
            AbsoluteColorimetricIntent = 3
            Other = 255
        End Enum

        ''' <summary>Enumerates the Orientation for images</summary>
        ''' <remarks></remarks>
        Public Enum Orientations As UShort
            ''' <summary>
            ''' UnKnown is returned for stored values outside 1 to 8, and NA for a missing tag. The
            ''' setter writes the member's number as two bytes, so writing UnKnown or NA stores 255
            ''' or 256 in the file.
            ''' </summary>
            TopLeft = 1
            TopRight = 2
            BottomRight = 3
            BottomLeft = 4
            LeftTop = 5
            RightTop = 6
            RightBottom = 7
            LftBottom = 8
            UnKnown = 255
            NA = 256
        End Enum

        ''' <summary>Enumerates the mode of the Flash</summary>
        ''' <remarks></remarks>
        Public Enum FlashModes As UShort
            ''' <summary>
            ''' The getter needs an exact match, so any combined flag value not listed here, for
            ''' example 9, comes back as Unknown rather than Fired.
            ''' </summary>
            NotFired = &H0
            Fired = &H1
            FiredButNoStrobeReturned = &H5
            FiredAndStrobeReturned = &H7
            Unknown = &HFF
            NA = &H100
        End Enum

        ''' <summary>Enumerates the focal plane resolution units</summary>
        ''' <remarks></remarks>
        Public Enum FocalResUnits As UShort
            ''' <summary>
            ''' Read from tag 0xA210 as an unsigned short. Stored values other than 2 or 3 map to
            ''' Unknown, and a missing tag maps to NA.
            ''' </summary>
            Inches = 2
            Centimeters = 3
            Unknown = &HFF
            NA = &H100
        End Enum

        ''' <summary>Enumerates the ResolutionUnits in diffrent forms</summary>
        ''' <remarks></remarks>
        Public Enum ResolutionUnits As UShort
            ''' <summary>
            ''' ResolutionUnit maps stored values here. ResolutionX and ResolutionY test the raw
            ''' number 3, which is Centimeters, directly instead of going through this enum.
            ''' </summary>
            Inches = 2
            Centimeters = 3
            Unknown = &HFF
            NA = &H100
        End Enum

        ''' <summary>Enumerates the ResolutionXUnits</summary>
        ''' <remarks></remarks>
        Public Enum ResolutionXUnits As UShort
            pixelsperinch = 1
            pixelsperCentimeter = 2
            NA = &H100
        End Enum

        ''' <summary>Enumerates the ResolutionYUnits</summary>
        ''' <remarks></remarks>
        Public Enum ResolutionYUnits As UShort
            pixelsperinch = 1
            pixelsperCentimeter = 2
            NA = &H100
        End Enum

        ''' <summary>Enumerates the PlanarConfigurations</summary>
        ''' <remarks></remarks>
        Public Enum PlanarConfigs As UShort
            ''' <summary>
            ''' Chunky is 0 and PlanarFormat is 1, so the declaration order does not follow the
            ''' numeric order; Enum.GetName resolves by value, so this has no effect on the getter.
            ''' </summary>
            PlanarFormat = 1
            Chunky = 0
            UnKnown = &HFF
            NA = &H100
        End Enum

        ''' <summary>Enumerates the PlanarConfigurations of thumbnail </summary>
        ''' <remarks></remarks>
        Public Enum ThumbnailPlanarConfigs As UShort
            PlanarFormat = 1
            Chunky = 0
            UnKnown = &HFF
            NA = &H100
        End Enum

        ''' <summary>Enumerates the ExposurePrograms</summary>
        ''' <remarks></remarks>
        Public Enum ExposurePrograms As UShort
            ''' <summary>
            ''' The ExposureProgram setter writes the member's number as an unsigned short, so
            ''' writing Unknown or NA puts 255 or 256 into the file.
            ''' </summary>
            Manual = 1
            Normal = 2
            AperturePriority = 3
            ShutterPriority = 4
            Creative = 5
            Action = 6
            Portrait = 7
            Landscape = 8
            Unknown = 255
            NA = 256
        End Enum

        ''' <summary>Enumerates the MeteringModes</summary>
        ''' <remarks></remarks>
        Public Enum MeteringModes As UShort
            ''' <summary>
            ''' Unknown (0) is both what a stored 0 maps to and what the getter returns for any
            ''' unmatched value, so the two cases cannot be told apart.
            ''' </summary>
            Unknown = 0 ''not Reccomnended
            Average = 1
            Center = 2
            Spot = 3
            MultiSpot = 4
            Pattern = 5
            [Partial] = 6
            other = 255
            NA = 256
        End Enum

        ''' <summary>Enumerates the GrayResponseUnits</summary>
        ''' <remarks></remarks>
        Public Enum GrayResponseUnits As UShort
            ''' <summary>
            ''' Only GrayResponseUnit reads this enum, from tag 0x122; there is no setter.
            ''' </summary>
            tenths = 0
            hundredths = 1
            thousandths = 2
            tenthousandths = 3
            UnKnown = &HFF
            NA = &H100
        End Enum

        ''' <summary>Enumerates the Configurations of Components</summary>
        ''' <remarks></remarks>
        Public Enum CompConfigs As Integer
            ''' <summary>
            ''' These two values are the decimal numbers the CompConfig getter builds by joining the
            ''' non-zero component bytes: bytes 1,2,3 give 123 (0x7B), and bytes 4,5,6 give 456
            ''' (0x1C8).
            ''' </summary>
            YCbCr = &H7B
            RGB = &H1C8
            Unknown = &HFF
            NA = &H100
        End Enum


        ''' <summary>Enumerates Light sources</summary>
        ''' <remarks></remarks>
        Public Enum LightSources As UShort
            ''' <summary>
            ''' Unmatched stored values map to Unknown, which is the same as a stored 0; a missing
            ''' tag maps to NA.
            ''' </summary>
            Unknown = 0
            Daylight = 1
            Fluorescent = 2
            Tungsten = 3
            Flash = 10
            StandardLightA = 17
            StandardLightB = 18
            StandardLightC = 19
            D55 = 20
            D65 = 21
            D75 = 22
            Other = 255
            NA = 256
        End Enum

        ''' <summary>Enumerates ColorSpaces</summary>
        ''' <remarks></remarks>
        Public Enum ColorSpaces As UShort
            ''' <summary>
            ''' Unlike ColorRepresentations, 65535 is Uncaliberated here and unmatched values map to
            ''' reserved (0). So the same stored 255 reads as Uncaliberated through
            ''' ColorRepresentation and as reserved through ColorSpace.
            ''' </summary>
            sRGB = 1
            Uncaliberated = 65535
            reserved = 0
            NA = 256
        End Enum

        ''' <summary>Enumerates the GPSTimeNotations</summary>
        ''' <remarks></remarks>
        Public Enum GPSTimeNotations As Integer
            ''' <summary>
            ''' GetPropertyGPSTimeRational appends these names after the first three rationals by
            ''' index. An index of 3 or more has no name, and Enum.GetName returns Nothing there, so
            ''' nothing is appended.
            ''' </summary>
            hr = 0
            mm = 1
            ss = 2
        End Enum

        '''<summary>Enumerates the ResoultionLength units for images</summary>
        ''' <remarks></remarks>
        Public Enum ResolutionXLengthUnits As UShort
            ''' <summary>
            ''' Read from tag 0x5003 as an unsigned short. The ResolutionXLengthUnit setter has no
            ''' body, so this enum is only read.
            ''' </summary>
            Inches = 1
            centimeters = 2
            points = 3
            picas = 4
            columns = 5
            UnKnown = &HFF
            NA = &H100
        End Enum

        '''<summary>Enumerates the ResoultionLength units for images</summary>
        ''' <remarks></remarks>
        Public Enum ResolutionYLengthUnits As UShort
            Inches = 1
            centimeters = 2
            points = 3
            picas = 4
            columns = 5
            UnKnown = &HFF
            NA = &H100
        End Enum

        '''<summary>Enumerates the Halftone LPI units</summary>
        ''' <remarks></remarks>
        Public Enum HalftoneLPIUnits As UShort
            ''' <summary>
            ''' Stored values 1 and 2 map to members; anything else maps to UnKnown, and a missing
            ''' tag to NA.
            ''' </summary>
            LinesPerInch = 1
            LinesPerCentimeter = 2
            UnKnown = &HFF
            NA = &H100
        End Enum

        '''<summary>Enumerates the HalftoneScreens of images </summary>
        ''' <remarks></remarks>
        Public Enum HalftoneScreens As UInteger
            ''' <summary>
            ''' Declared As UInteger because the getter widens a single byte into a UInteger before
            ''' the IsDefined check. The getter never returns NA.
            ''' </summary>
            UsePrintersDefaultScreens = 1
            DontUsePrintersDefaultScreens = 2
            UnKnown = 255
            NA = 256
        End Enum

        ''' <summary>Enumerates the HalftoneShapes for the shapes of the image</summary>
        ''' <remarks></remarks>
        Public Enum HalftoneShapes As UShort
            ''' <summary>
            ''' There is no member for 5, so a stored 5 maps to UnKnown, like other unmatched
            ''' values.
            ''' </summary>
            Round = 0
            Ellipse = 1
            Line = 2
            Square = 3
            Cross = 4
            Diamond = 6
            UnKnown = &HFF
            NA = &H100
        End Enum


        '''<summary>Enumerates ThumbnailFormats</summary>
        ''' <remarks></remarks>
        Public Enum ThumbnailFormats As UInteger
            ''' <summary>
            ''' Declared As UInteger so the value from GetPropertyUInt32 can be passed to
            ''' Enum.IsDefined without a type mismatch.
            ''' </summary>
            RGB = 1
            JPEG = 2
            Unknown = &HFF
            NA = &H100
        End Enum

        '''<summary>Enumerates Orientation of Thumbnail</summary>
        ''' <remarks></remarks>
        Public Enum ThumbnailOrientations As UShort
            ''' <summary>
            ''' Mirrors Orientations for thumbnail tag 0x5029; the getter and setter follow the same
            ''' rules.
            ''' </summary>
            TopLeft = 1
            TopRight = 2
            BottomRight = 3
            BottomLeft = 4
            LeftTop = 5
            RightTop = 6
            RightBottom = 7
            LftBottom = 8
            UnKnown = &HFF
            NA = &H100
        End Enum

        ''' <summary>
        ''' Unknown is 0 here rather than 0xFF. The getter returns it both for a stored 0 and for
        ''' any unmatched value.
        ''' </summary>
        Public Enum ThumbnailResolutionUnits As UShort
            Inches = 2
            centimeters = 3
            Unknown = 0
            NA = &H100
        End Enum

#End Region 'Enumerations


#Region "structures"

        ''' <summary>Rational type number</summary>
        ''' <remarks></remarks>
        Public Structure Rational
            ''' <summary>
            ''' The field order follows the stored layout that Access_Rational reads: the first four
            ''' bytes are the numerator and the next four the denominator.
            ''' </summary>
            Public Numerator As UInt32
            Public Denominator As UInt32


            ''' <summary>ToString</summary>
            ''' <param name="Delimiter">Rational number delimiters</param>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Function ToString(Optional ByVal Delimiter As String = "/") As String
                ' With the default delimiter, a rational of 72 over 1 gives "72/1". The numbers
                ' are formatted with the current culture.
                Try
                    Return Numerator & Delimiter & Denominator
                Catch ex As Exception
                    ' This rethrow pattern is used throughout the class: callers receive a plain
                    ' System.Exception carrying only the message, and the original exception type
                    ' and stack trace are lost.
                    Throw New Exception(ex.Message)
                End Try
            End Function

            ''' <summary>ToDouble</summary>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Function ToDouble() As Double
                Try
                    ' Floating-point division does not throw. A zero denominator gives Infinity,
                    ' and 0 over 0 gives NaN; a Rational left at its defaults is 0 over 0.
                    Return CDbl(Numerator) / CDbl(Denominator)
                Catch ex As Exception
                    Throw New Exception(ex.Message)
                End Try
            End Function

            ''' <summary>ToInteger</summary>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Function ToInteger() As Integer
                Try
                    ' The Double quotient is converted to Integer on return, rounding to the
                    ' nearest value with ties to even: 7 over 2 gives 4, and 5 over 2 gives 2. A
                    ' zero denominator makes that conversion throw OverflowException, which is
                    ' rethrown as a plain Exception.
                    Return CDbl(Numerator) / CDbl(Denominator)
                Catch ex As Exception
                    Throw New Exception(ex.Message)
                End Try
            End Function
        End Structure

        ''' <summary>Signed rational type Number</summary>
        ''' <remarks></remarks>
        Public Structure SRational
            ''' <summary>
            ''' Signed counterpart of Rational, filled by Access_SRational for SignedRational tags
            ''' such as ExposureBias, ShutterSpeed and Brightness.
            ''' </summary>
            Public Numerator As Int32
            Public Denominator As Int32


            ''' <summary>ToString</summary>
            ''' <param name="Delimiter"></param>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Function ToString(Optional ByVal Delimiter As String = "/") As String
                Try
                    Return Numerator & Delimiter & Denominator
                Catch ex As Exception
                    Throw New Exception(ex.Message)
                End Try
            End Function

            ''' <summary>ToDouble</summary>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Function ToDouble() As Double
                Try
                    Return CDbl(Numerator) / CDbl(Denominator)
                Catch ex As Exception
                    Throw New Exception(ex.Message)
                End Try
            End Function

            ''' <summary>ToInteger</summary>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Function ToInteger() As Integer
                ' In VB, "/" on two Integers yields a Double, and the return rounds it with ties
                ' to even. There is no Try here, so a zero denominator reaches the caller as
                ' OverflowException.
                Return CInt(Numerator) / CInt(Denominator)
            End Function
        End Structure

#End Region 'structures


        ''' <summary>
        ''' The single image every member reads and writes. It stays Nothing if the constructor
        ''' fails to load the file, and GetThumbnail replaces it with a 40 by 40 thumbnail.
        ''' </summary>
        Private _ImageBitmap As Bitmap
        ''' <summary>
        ''' Scratch item shared by SetPropertyInt16, SetPropertyBytes, SetPropertyInt32,
        ''' SetPropertyRational and one branch of SetPropertySRational. Each overwrites it before
        ''' use, so it only holds whatever was last prepared.
        ''' </summary>
        Private _PropertyItem As PropertyItem
        ''' <summary>
        ''' Used by Access_String to decode tag bytes. ASCIIEncoding decodes any byte above 127 as
        ''' '?', so non-ASCII text in a tag does not survive a read.
        ''' </summary>
        Private _charEncoder As System.Text.ASCIIEncoding = System.Text.Encoding.ASCII
        ''' <summary>
        ''' Source of the save path for every setter, through FileInfo. Set by the constructor.
        ''' </summary>
        Private _filePath As String = Nothing

        ''' <summary>
        ''' The path is stored before loading so that FileInfo works even if loading fails. Load
        ''' errors are only logged, so the caller gets an object whose other members will fail on
        ''' the missing bitmap.
        ''' </summary>
        Sub New(ByVal Filename As String)
            Try
                _filePath = Filename
                ' FromFile is inherited from Image and returns an Image, which is narrowed to
                ' Bitmap here. The file stays open until the bitmap is disposed.
                _ImageBitmap = Bitmap.FromFile(Filename)
            Catch ex As Exception
                ' Errors are logged with an empty GUID, and the message text is built from strings
                ' returned by f.hx plus the exception message.
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, f.hx.dvx(), f.hx.dxe() & ex.Message)
            End Try
        End Sub


        '   0x0100
        ReadOnly Property Width() As String
            Get
                ' Pixel width converted to text, with the string from f.hx.deg() appended;
                ' Dimensions reuses this result.
                Return (_ImageBitmap.Width & f.hx.deg())
            End Get
        End Property

        ReadOnly Property PixelFormat() As System.Drawing.Imaging.PixelFormat
            Get
                Return _ImageBitmap.PixelFormat
            End Get
        End Property

        '    0x0101 
        ReadOnly Property Height() As String
            Get
                Return (_ImageBitmap.Height & f.hx.deg())
            End Get
        End Property

        'To Find out the number of Frames available
        ReadOnly Property FrameCount() As Integer
            Get
                ' Only the first frame dimension is counted. A single-frame image has one
                ' dimension, so this returns 1 for it.
                Dim ImageGuids As Guid() = _ImageBitmap.FrameDimensionsList
                Dim Index As FrameDimension = New FrameDimension(ImageGuids(0))
                Return _ImageBitmap.GetFrameCount(Index)
            End Get
        End Property

        ''' <summary>
        ''' 
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property VerticalResolution() As UInt32
            Get
                ' HorizontalResolution and VerticalResolution are Singles, and returning them as
                ' UInt32 rounds to the nearest whole number: 96.0 gives 96, and 71.6 gives 72.
                Return _ImageBitmap.VerticalResolution
            End Get
            Set(ByVal Value As UInt32)
                ' The current horizontal value is passed through unchanged, so only the vertical
                ' value changes. The ResolutionY id serves only as SetResolution's test for
                ' whether the image already carries that tag.
                SetResolution(TagNames.ResolutionY, _ImageBitmap.HorizontalResolution, Value)
            End Set
        End Property


        ''' <summary>
        ''' 
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property HorizontalResolution() As UInt32
            Get
                ' Rounded to a whole number in the same way as VerticalResolution.
                Return _ImageBitmap.HorizontalResolution
            End Get
            Set(ByVal Value As UInt32)
                ' Keeps the current vertical resolution and sends the new horizontal one;
                ' SetResolution decides between rewriting tags and setting bitmap DPI.
                SetResolution(TagNames.ResolutionX, Value, _ImageBitmap.VerticalResolution)
            End Set
        End Property


        '   Non-EXIF Properties

        '   Image Width & Height
        ReadOnly Property Dimensions() As String
            Get
                ' Concatenates the two already-formatted strings from Width and Height with the
                ' string from f.hx.def() between them.
                Return Width & f.hx.def() & Height
            End Get
        End Property


        '    0x011a
        ReadOnly Property ResolutionX() As String
            Get
                ' Reads tag 282 as an unsigned rational. When the tag is missing,
                ' GetPropertyRational returns 0 over 1, so Res is 0.
                Dim Res As Double = GetPropertyRational(282).ToDouble()
                ' Tag 296 holding 3 (Centimeters in ResolutionUnits) means pixels per centimetre.
                ' Multiplying by 2.54 gives pixels per inch, and text is appended: 11811 over 100,
                ' which is 118.11, becomes 299.9994.
                If GetPropertyUInt16(296, 0) = 3 Then
                    Return (Res * 2.54) & f.hx.dxd()
                Else
                    ' For any other unit, or when the unit tag is absent, the Double is converted
                    ' to text with no suffix, so a missing resolution tag reads as "0".
                    Return Res
                End If
            End Get
        End Property

        '    0x011b
        ReadOnly Property ResolutionY() As String
            Get
                ' Same steps as ResolutionX, applied to tag 283.
                Dim Res As Double = GetPropertyRational(283).ToDouble()
                If GetPropertyUInt16(296, 0) = 3 Then
                    Return (Res * 2.54) & f.hx.dxd()
                Else
                    Return Res
                End If
            End Get
        End Property

        '''<summary>DateTimeDigitized</summary>
        ''' <remarks></remarks>    '    0x9004
        Public Property DateTimeDigitized() As DateTime
            Get
                ' If parsing fails, DTD keeps its default value, DateTime.MinValue, which is what
                ' DateTimeOriginal sets explicitly in the same case.
                Dim DTD As DateTime
                Try
                    ' When the tag is missing, GetPropertyString returns Nothing, and ParseExact
                    ' throws ArgumentNullException, which is swallowed here. The format string
                    ' from f.hx.dxa() is the same one the setter writes with, and the Nothing
                    ' provider means the current culture.
                    DTD = DateTime.ParseExact(GetPropertyString(36868), f.hx.dxa(), Nothing)
                Catch ex As Exception

                End Try
                Return DTD
            End Get
            Set(ByVal Value As DateTime)
                ' Formats with the same pattern the getter parses, writes the result as an ASCII
                ' tag and saves the file at once.
                SetPropertyString(TagNames.DTDigitized, Value.ToString(f.hx.dxa()), ImageTypes.AsciiString, FileInfo.FullName)
            End Set
        End Property

        '    0x9202
        ''' <summary>LensAperture</summary>
        ''' <remarks></remarks>
        Public Property LensAperture() As Double
            Get
                ' Returns 0.0 when the tag is absent, rather than taking the square-root power of
                ' the default 0 over 1, which would give 1.
                If IsPropertyDefined(&H9202) Then
                    ' Raises the square root of 2 to the stored APEX value: a stored 4 gives 4.0,
                    ' and a stored 5 gives about 5.66.
                    Return System.Math.Pow(Math.Sqrt(2.0), GetPropertyRational(&H9202).ToDouble)
                Else
                    Return 0.0
                End If
            End Get
            Set(ByVal Value As Double)
                ' Stored as the APEX value 2 * log2(f-number), the inverse of the getter.
                Dim SafeValue As New Decimal(2.0 * System.Math.Log(Value, 2.0))
                ' For a value of zero or less, Log returns negative infinity or NaN, and the
                ' Decimal constructor then throws OverflowException before anything is written.
                ' Through SetDecimaltoByte the value is kept to one decimal place: f/2.8 gives
                ' 2.97, which is stored as 30 over 10 and reads back as about f/2.83.
                SetPropertyRational(TagNames.LensAperture, SafeValue, ImageTypes.UnsignedRational, FileInfo.FullName)
            End Set
        End Property

        '   0x010e
        ''' <summary>ImageDescription</summary>
        ''' <remarks></remarks>
        Public Property ImageDescription() As String
            Get
                ' No default is passed, so a missing tag returns Nothing rather than an empty
                ' string.
                Return GetPropertyString(&H10E)
            End Get
            Set(ByVal Value As String)
                SetPropertyString(TagNames.ImageDescription, Value, ImageTypes.AsciiString, FileInfo.FullName)
            End Set
        End Property

        '   0x5025
        ''' <summary>ThumbnailImageDescription</summary>
        ''' <remarks></remarks>
        Public Property ThumbnailImageDescription() As String
            Get
                ' Thumbnail counterpart of ImageDescription; like the other string getters, it
                ' returns Nothing when the tag is absent.
                Return GetPropertyString(&H5025)
            End Get
            Set(ByVal Value As String)
                SetPropertyString(TagNames.ThumbnailImageDescription, Value, ImageTypes.AsciiString, FileInfo.FullName)
            End Set
        End Property

        '   0x9291
        ''' <summary>DTOrigSS</summary>
        ''' <remarks></remarks>
        Public Property DTOrigSS() As String
            Get
                ' The sub-second fields are kept as raw ASCII text; the code does not parse or
                ' validate them as numbers.
                Return GetPropertyString(&H9291)
            End Get
            Set(ByVal Value As String)
                SetPropertyString(TagNames.DTOrigSS, Value, ImageTypes.AsciiString, FileInfo.FullName)
            End Set
        End Property

        '   0x9292
        ''' <summary>DTDigSS</summary>
        ''' <remarks></remarks>
        Public Property DTDigSS() As String
            Get
                Return GetPropertyString(&H9292)
            End Get
            Set(ByVal Value As String)
                SetPropertyString(TagNames.DTDigSS, Value, ImageTypes.AsciiString, FileInfo.FullName)
            End Set
        End Property

        '   0x9290
        ''' <summary>DTSubsec</summary>
        ''' <remarks></remarks>
        Public Property DTSubsec() As String
            Get
                Return GetPropertyString(&H9290)
            End Get
            Set(ByVal Value As String)
                SetPropertyString(TagNames.DTSubsec, Value, ImageTypes.AsciiString, FileInfo.FullName)
            End Set
        End Property

        '   0x829d
        ''' <summary>FNumber</summary>
        ''' <remarks></remarks>
        Public Property FNumber() As Double
            Get
                ' Unsigned rational read from tag 0x829D; a missing tag yields 0 over 1, so this
                ' returns 0.
                Return GetPropertyRational(&H829D).ToDouble()
            End Get
            Set(ByVal Value As Double)
                ' The Double is boxed as Object, and SetPropertyRational chooses its encoding from
                ' the boxed value's runtime type through IsDecimal.
                SetPropertyRational(TagNames.Fnumber, Value, ImageTypes.UnsignedRational, FileInfo.FullName)
            End Set
        End Property

        '   0x920a
        ''' <summary>FocalLength</summary>
        ''' <remarks></remarks>
        Public Property FocalLength() As Double
            Get
                Return GetPropertyRational(&H920A).ToDouble()
            End Get
            Set(ByVal Value As Double)
                SetPropertyRational(TagNames.FocalLength, Value, ImageTypes.UnsignedRational, FileInfo.FullName)
            End Set
        End Property

        '   0x0301
        ''' <summary>Gamma</summary>
        ''' <remarks></remarks>
        Public Property Gamma() As Double
            Get
                Return GetPropertyRational(&H301).ToDouble()
            End Get
            Set(ByVal Value As Double)
                SetPropertyRational(TagNames.Gamma, Value, ImageTypes.UnsignedRational, FileInfo.FullName)
            End Set
        End Property

        '    0x013e
        ''' <summary>WhitePoint</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property WhitePoint() As String
            Get
                ' Joins every rational stored in the tag into one string, using
                ' GetPropertyMRational; an item of eight bytes or fewer returns Nothing.
                Return GetPropertyMRational(&H13E)
            End Get
            Set(ByVal Value As String)
            End Set
        End Property

        '   0x5035
        ''' <summary>ThumnailWhitePoint</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ThumbnailWhitePoint() As String
            Get
                Return GetPropertyMRational(&H5035)
            End Get
            Set(ByVal Value As String)
            End Set
        End Property

        '    0x5036
        ''' <summary>ThumbnailPrimaryChromaticities</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ThumbnailPrimaryChromaticities() As String
            Get
                ' Same formatting as WhitePoint, applied to the thumbnail chromaticity tag.
                Return GetPropertyMRational(&H5036)
            End Get
            Set(ByVal Value As String)
            End Set
        End Property
        '    0x013f
        ''' <summary>PrimaryChromaticities</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property PrimaryChromaticities() As String
            Get
                Return GetPropertyMRational(&H13F)
            End Get
            Set(ByVal Value As String)
            End Set
        End Property

        '    0x5037
        ''' <summary>ThumbnailYCbCrCoefficients</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ThumbnailYCbCrCoefficients() As String
            Get
                Return GetPropertyMRational(&H5037)
            End Get
            Set(ByVal Value As String)
            End Set
        End Property

        '   0x9286
        ''' <summary>UserComment</summary>
        ''' <remarks></remarks>
        Public Property UserComment() As String
            Get
                ' The whole byte array is decoded as ASCII, so any header bytes stored at the
                ' front of the tag come back as part of the text.
                Return GetPropertyString(&H9286)
            End Get
            Set(ByVal Value As String)
                SetPropertyString(TagNames.UserComment, Value, ImageTypes.AsciiString, FileInfo.FullName)
            End Set
        End Property

        '   0x0131
        ''' <summary>CreationSoftware</summary>
        ''' <remarks></remarks>
        Public Property CreationSoftware() As String
            Get
                Return GetPropertyString(&H131)
            End Get
            Set(ByVal Value As String)
                SetPropertyString(TagNames.CreationSoftware, Value, ImageTypes.AsciiString, FileInfo.FullName)
            End Set
        End Property

        '   0x9000
        ''' <summary>Version</summary>
        ''' <remarks></remarks>
        Public ReadOnly Property Version() As String
            Get
                ' The version tag is decoded as ASCII text, with one trailing character stripped
                ' under the same rule as any other string tag.
                Return GetPropertyString(&H9000)
            End Get
        End Property

        '   0x010d
        ''' <summary>DocumentName</summary>
        ''' <remarks></remarks>
        Public ReadOnly Property DocumentName() As String
            Get
                Return GetPropertyString(&H10D)
            End Get
        End Property

        '   0x829a
        ''' <summary>ExposureTime</summary>
        ''' <remarks></remarks>
        Public Property ExposureTime() As Double
            Get
                Return GetPropertyRational(&H829A).ToDouble()
            End Get
            Set(ByVal Value As Double)
                SetPropertyRational(TagNames.ExposureTime, Value, ImageTypes.UnsignedRational, FileInfo.FullName)
            End Set
        End Property

        '   0x0110
        ''' <summary>EquipmentModel</summary>
        ''' <remarks></remarks>
        Public Property EquipmentModel() As String
            Get
                Return GetPropertyString(&H110)
            End Get
            Set(ByVal Value As String)
                SetPropertyString(TagNames.EquipmentModel, Value, ImageTypes.AsciiString, FileInfo.FullName)
            End Set
        End Property

        '   0x0002
        Public ReadOnly Property GPSLatitude() As String
            Get
                ' Formatted as degrees with minutes, or degrees, minutes and seconds, by
                ' GetPropertyGPSRational, depending on how many rationals the tag holds.
                Return GetPropertyGPSRational(2)
            End Get
        End Property

        '   0x0001
        Public ReadOnly Property GPSLatitudeRef() As String
            Get
                ' GPS reference tags are read as ASCII by id alone, in the same id space as the
                ' main image tags.
                Return GetPropertyString(1)
            End Get
        End Property

        '   0x0004
        Public ReadOnly Property GPSLongitude() As String
            Get
                ' Same formatting as GPSLatitude, applied to GPS id 4.
                Return GetPropertyGPSRational(4)
            End Get
        End Property

        '   0x0003
        Public ReadOnly Property GPSLongitudeRef() As String
            Get
                Return GetPropertyString(3)
            End Get
        End Property

        '   0x5005
        Public ReadOnly Property PrintFlags() As String
            Get
                ' Decoded as ASCII even though the tag may hold binary flags; non-ASCII bytes come
                ' back as '?'.
                Return GetPropertyString(&H5005)
            End Get
        End Property

        '   0x5027
        Public Property ThumbnailEquipmentModel() As String
            Get
                ' Thumbnail counterpart of EquipmentModel; its setter writes ASCII and saves the
                ' file.
                Return GetPropertyString(&H5027)
            End Get
            Set(ByVal Value As String)
                SetPropertyString(TagNames.ThumbnailEquipModel, Value, ImageTypes.AsciiString, FileInfo.FullName)
            End Set
        End Property

        '   0x5032
        Public Property ThumbnailSoftwareUsed() As String
            Get
                Return GetPropertyString(&H5032)
            End Get
            Set(ByVal Value As String)
                SetPropertyString(TagNames.ThumbnailSoftwareUsed, Value, ImageTypes.AsciiString, FileInfo.FullName)
            End Set
        End Property

        '   0x8298
        Public ReadOnly Property Copyright() As String
            Get
                Return GetPropertyString(&H8298)
            End Get
        End Property

        ''' <summary>GetPropertyRational</summary>
        ''' <param name="Pid"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetPropertyRational(ByVal Pid As Integer) As Rational
            ' Only the first eight bytes are decoded, so a tag holding several rationals returns
            ' just the first one.
            Try
                If IsPropertyDefined(Pid) Then
                    ' A value shorter than eight bytes makes Array.Copy in Access_Rational throw,
                    ' and the exception lands in the Catch below.
                    Return Access_Rational(_ImageBitmap.GetPropertyItem(Pid).Value)
                Else
                    Dim DefaultRational As Rational
                    DefaultRational.Numerator = 0
                    DefaultRational.Denominator = 1
                    Return DefaultRational
                End If
            Catch exception As Exception
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, f.hx.dvx(), f.hx.dwg(), exception.Message)
            End Try
        End Function

        'For the GPSRational we display like degrees, minutes and seconds
        ''' <summary>GetPropertyGPSRational</summary>
        ''' <param name="Pid"></param>
        ''' <param name="DefaultValue"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetPropertyGPSRational(ByVal Pid As Integer, Optional ByVal DefaultValue As String = Nothing) As String


            ' Tags holding two rationals are formatted one way and tags holding three another. Any
            ' other count, including one, returns DefaultValue, and so does a missing tag.
            Try
                If IsPropertyDefined(Pid) Then
                    ' Get_MrationalCount rounds length over 8, so a 20-byte value counts as 2 (2.5
                    ' rounds to even) and takes this branch.
                    If Get_MrationalCount(_ImageBitmap.GetPropertyItem(Pid).Value) = 2 Then
                        ' The second quotient is divided by 100 before concatenation: 51 over 1
                        ' and 3050 over 100 give "51", text, then 0.305, then text.
                        Return Access_Rational(ByteArray_Mrational(_ImageBitmap.GetPropertyItem(Pid).Value)).ToDouble() & f.hx.dwb() & Access_Rational(ByteArray_2ndMrational(_ImageBitmap.GetPropertyItem(Pid).Value)).ToDouble() / 100 & f.hx.dwc()

                    ElseIf Get_MrationalCount(_ImageBitmap.GetPropertyItem(Pid).Value) = 3 Then
                        ' Three rationals such as 51/1, 30/1 and 15/1 produce 51, 30 and 15, each
                        ' followed by its own separator text from f.hx.
                        Return Access_Rational(ByteArray_Mrational(_ImageBitmap.GetPropertyItem(Pid).Value)).ToDouble() & f.hx.dwb() & Access_Rational(ByteArray_2ndMrational(_ImageBitmap.GetPropertyItem(Pid).Value)).ToDouble() & f.hx.dwd() & Access_Rational(ByteArray_3rdMrational(_ImageBitmap.GetPropertyItem(Pid).Value)).ToDouble() & f.hx.dwe()
                    Else
                        ' A tag with one, or four or more, rationals gets the caller's default,
                        ' which is Nothing unless one is given.
                        Return DefaultValue
                    End If
                Else
                    Return DefaultValue

                End If
            Catch ex As Exception
                ' On error the function logs and falls off its end, returning Nothing.
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, f.hx.dvx(), f.hx.dwf(), ex.Message)
            End Try
        End Function

        ''' <summary>GetPropertyMRational</summary>
        ''' <param name="Pid"></param>
        ''' <param name="DefaultValue"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetPropertyMRational(ByVal Pid As Integer, Optional ByVal DefaultValue As String = Nothing) As String
            ' Converts every rational in the tag to a Double and joins them into one string, each
            ' value preceded by the text from f.hx.dbk(), so the result starts with that text.
            Try
                Dim MRationalValues As String = Nothing
                Dim CurrentLoc As Integer = 0
                If IsPropertyDefined(Pid) Then
                    ' An item of exactly eight bytes, a single rational, is defined but skipped,
                    ' so the method returns Nothing rather than one value.
                    If _ImageBitmap.GetPropertyItem(Pid).Value.Length > 8 Then
                        ' The count comes from the rounded length over 8. A 28-byte value counts
                        ' as 4, so the last copy runs past the end, throws, and the error is
                        ' logged, returning Nothing.
                        For i As Integer = 0 To Get_MrationalCount(_ImageBitmap.GetPropertyItem(Pid).Value) - 1
                            ' 16 bytes holding 1/2 and 3/4 give text, 0.5, text, 0.75. CurrentLoc
                            ' advances eight bytes per rational.
                            MRationalValues &= f.hx.dbk() & Access_Rational(ByteArray_Mrational(_ImageBitmap.GetPropertyItem(Pid).Value, CurrentLoc)).ToDouble()
                            CurrentLoc += 8
                        Next
                    End If

                Else
                    Return DefaultValue
                End If
                ' Still Nothing when the item was eight bytes or fewer, because the loop never
                ' ran.
                Return MRationalValues
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, f.hx.dvx(), f.hx.dwa(), ex.Message)
            End Try
        End Function

        ''' <summary>GetPropertyGPSTimeRational</summary>
        ''' <param name="Pid"></param>
        ''' <param name="DefaultValue"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetPropertyGPSTimeRational(ByVal Pid As Integer, Optional ByVal DefaultValue As String = Nothing) As String

            ' Same traversal as GetPropertyMRational, but each value is followed by the
            ' GPSTimeNotations name at its index, not preceded by separator text.
            Try
                Dim MRationalValues As String = Nothing
                Dim CurrentLoc As Integer = 0
                If IsPropertyDefined(Pid) Then
                    If _ImageBitmap.GetPropertyItem(Pid).Value.Length > 8 Then
                        For i As Integer = 0 To Get_MrationalCount(_ImageBitmap.GetPropertyItem(Pid).Value) - 1
                            ' Three rationals 14/1, 30/1 and 5/1 produce "14hr30mm5ss".
                            MRationalValues &= Access_Rational(ByteArray_Mrational(_ImageBitmap.GetPropertyItem(Pid).Value, CurrentLoc)).ToDouble() & [Enum].GetName(GetType(GPSTimeNotations), i)
                            CurrentLoc += 8
                        Next
                    End If
                Else
                    Return DefaultValue
                End If
                Return MRationalValues
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, f.hx.dvx(), f.hx.dvz(), ex.Message)
            End Try
        End Function

        ''' <summary>Get_MrationalCount</summary>
        ''' <param name="Data"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Get_MrationalCount(ByVal Data As Byte()) As Integer
            ' Returns 0 when Data is Nothing, so callers that loop to count minus 1 skip the loop.
            Dim ByteCount As Integer
            Try
                If Not Data Is Nothing Then
                    ' Dividing with "/" gives a Double, and assigning it to an Integer rounds with
                    ' ties to even: 24 gives 3, 12 gives 2, 20 gives 2, and 28 gives 4.
                    ByteCount = Data.Length / 8
                End If
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, f.hx.dvx(), f.hx.dvy(), ex.Message)
            End Try
            Return ByteCount
        End Function

        ''' <summary>ByteArray_Mrational</summary>
        ''' <param name="Data"></param>
        ''' <param name="cp"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function ByteArray_Mrational(ByVal Data As Byte(), ByVal cp As Integer) As Byte()
            ' Copies the eight-byte rational that starts at offset cp; fewer than eight bytes
            ' remaining makes Array.Copy throw, and the error is rethrown.
            Dim ByteArray As Byte()
            Dim ByteArray1 As Byte()
            Try
                ByteArray = New Byte(7) {}
                Array.Copy(Data, cp, ByteArray, 0, 8)
                ByteArray1 = ByteArray
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            Return ByteArray1
        End Function

        ''' <summary>GetPropertySRational</summary>
        ''' <param name="Pid"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetPropertySRational(ByVal Pid As Integer) As SRational
            ' Unlike GetPropertyRational, errors here are rethrown rather than logged, so the
            ' signed getters can throw to their callers.
            Try
                If IsPropertyDefined(Pid) Then
                    Return Access_SRational(_ImageBitmap.GetPropertyItem(Pid).Value)
                Else
                    Dim DefaultSRational As SRational
                    DefaultSRational.Numerator = 0
                    DefaultSRational.Denominator = 1
                    Return DefaultSRational
                End If
            Catch ex As Exception
                ' Wraps any failure from the lookup or from Access_SRational in a plain Exception.
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>When getting ratio properties they are parsed and set Rational properties seperate</summary>
        ''' <param name="Pid"></param>
        ''' <param name="DefaultValue"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetPropertyRatio(ByVal Pid As Integer, Optional ByVal DefaultValue As String = Nothing) As String
            ' There is no Try here; Access_Ratio logs its own failures and returns Nothing, which
            ' this passes straight back.
            If IsPropertyDefined(Pid) Then
                Return Access_Ratio(_ImageBitmap.GetPropertyItem(Pid).Value)
            Else
                Return DefaultValue
            End If
        End Function

        ''' <summary>GetPropertyString</summary>
        ''' <param name="Pid"></param>
        ''' <param name="DefaultValue"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetPropertyString(ByVal Pid As Integer, Optional ByVal DefaultValue As String = Nothing) As String
            ' A missing tag returns DefaultValue. Errors in the lookup or the decoding are
            ' rethrown, not logged, unlike the numeric getters.
            Try
                If IsPropertyDefined(Pid) Then
                    Return Access_String(_ImageBitmap.GetPropertyItem(Pid).Value)
                Else
                    Return DefaultValue
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>Access_String</summary>
        ''' <param name="Data"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Access_String(ByVal Data As Byte()) As String
            ' Decodes the whole item as ASCII and strips one trailing character when the decoded
            ' text ends with the string returned by f.hx.deh().
            Dim ResultString As String
            Try
                Dim TempString As String = String.Empty
                If Not Data Is Nothing Then
                    ' Each byte becomes one character, and bytes above 127 become '?'.
                    TempString = _charEncoder.GetString(Data)
                    ' Exactly one character is removed, however long the string being matched is.
                    If TempString.EndsWith(f.hx.deh()) Then
                        TempString = TempString.Substring(0, TempString.Length - 1)
                    End If
                End If
                ResultString = TempString
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            Return ResultString
        End Function

        ''' <summary>IsPropertyDefined</summary>
        ''' <param name="Pid"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function IsPropertyDefined(ByVal Pid As Integer) As Boolean
            ' A linear search of PropertyIdList on every call. When _ImageBitmap is Nothing, the
            ' resulting exception is rethrown, so every getter fails after a failed load.
            Try
                Return (Array.IndexOf(Of Integer)(_ImageBitmap.PropertyIdList, Pid) > -1)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Needs at least eight bytes. Bytes 0 to 3 are the numerator and 4 to 7 the denominator,
        ''' read with BitConverter; on a little-endian machine, 48 00 00 00 01 00 00 00 gives 72
        ''' over 1.
        ''' </summary>
        Private Function Access_Rational(ByVal Data As Byte()) As Rational
            Try
                Dim ResultRational As New Rational
                Dim TempNumBytes As Byte()
                Dim TempDenomBytes As Byte()

                TempNumBytes = New Byte(3) {}
                TempDenomBytes = New Byte(3) {}

                ' Fewer than eight bytes makes one of these copies throw ArgumentException, which
                ' is rethrown as a plain Exception.
                Array.Copy(Data, 0, TempNumBytes, 0, 4)
                Array.Copy(Data, 4, TempDenomBytes, 0, 4)

                ' BitConverter uses the machine's byte order; the code does not check the byte
                ' order stored in the file.
                ResultRational.Denominator = BitConverter.ToUInt32(TempDenomBytes, 0)
                ResultRational.Numerator = BitConverter.ToUInt32(TempNumBytes, 0)

                Return ResultRational
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Overload with no offset: it returns the first rational's eight bytes, and the 2nd and
        ''' 3rd helpers below read at offsets 8 and 16.
        ''' </summary>
        Private Function ByteArray_Mrational(ByVal Data As Byte()) As Byte()
            Dim Mr1Byte As Byte() = Nothing
            Try
                Mr1Byte = New Byte(7) {}
                Array.Copy(Data, 0, Mr1Byte, 0, 8)
                Return Mr1Byte
            Catch exception As Exception
                Throw New Exception(exception.Message)
            End Try
        End Function

        ''' <summary>
        ''' Needs at least 16 bytes; a value holding only one rational makes the copy throw.
        ''' </summary>
        Private Function ByteArray_2ndMrational(ByVal Data As Byte()) As Byte()
            Try
                Dim ByteArray_2 As Byte() = New Byte(7) {}
                Array.Copy(Data, 8, ByteArray_2, 0, 8)
                Return ByteArray_2
            Catch exception As Exception
                Throw New Exception(exception.Message)
            End Try
        End Function
        ''' <summary>
        ''' Needs at least 24 bytes; GetPropertyGPSRational calls it only after counting three
        ''' rationals.
        ''' </summary>
        Private Function ByteArray_3rdMrational(ByVal Data As Byte()) As Byte()
            Try
                Dim ByteArray_3 As Byte() = New Byte(7) {}
                Array.Copy(Data, 16, ByteArray_3, 0, 8)
                Return ByteArray_3
            Catch exception As Exception
                Throw New Exception(exception.Message)
            End Try
        End Function

        ''' <summary>
        ''' Unlike Access_Rational, a short array is not an error here: fewer than eight bytes
        ''' yields 0 over 1.
        ''' </summary>
        Private Function Access_SRational(ByVal Data As Byte()) As SRational 'Signed numerator/denominator
            Dim ResultRational As New SRational
            Dim TempNumBytes As Byte()
            Dim tempDenomBytes As Byte()

            '   Check if Data array has atleast 8 byte and for first 8 byte those bytes contain
            '   first four byte numerator
            '   Next 4 - denominator
            '   Rational can be read only if we have array with 8 bytes
            Try
                TempNumBytes = New Byte(3) {}
                tempDenomBytes = New Byte(3) {}
                ' A Data of Nothing fails on .Length before this test, and the error is rethrown
                ' as a plain Exception.
                If Data.Length > 7 Then
                    Array.Copy(Data, 0, TempNumBytes, 0, 4)
                    Array.Copy(Data, 4, tempDenomBytes, 0, 4)
                    ResultRational.Denominator = BitConverter.ToInt32(tempDenomBytes, 0)
                    ResultRational.Numerator = BitConverter.ToInt32(TempNumBytes, 0)


                Else
                    ResultRational.Numerator = 0
                    ResultRational.Denominator = 1
                End If

                Return ResultRational
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Reads two unsigned shorts and joins them with the text from f.hx.dso(); on a
        ''' little-endian machine, bytes 02 00 01 00 give "2", text, "1".
        ''' </summary>
        Private Function Access_Ratio(ByVal Data As Byte()) As String
            Dim Line1 As UInt16
            Dim Line2 As UInt16 = 0
            Dim ResultRatio As String = Nothing
            Try
                ' Fewer than two bytes is reported as an error, which the Catch logs, and the
                ' method then returns Nothing.
                If Data.Length < 2 Then
                    Throw New ArgumentException(f.hx.dwn(), f.hx.dwi())
                End If
                Line1 = System.BitConverter.ToUInt16(Data, 0)
                ' With two or three bytes, only the first short is read, and the second part stays
                ' 0, giving "2", text, "0".
                If Data.Length >= 4 Then
                    Line2 = System.BitConverter.ToUInt16(Data, 2)
                End If
                ' Widening to UInteger makes the numbers concatenate as decimal text.
                ResultRatio = CUInt(Line1) & f.hx.dso() & CUInt(Line2)
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, f.hx.dvx(), f.hx.dwo(), ex.Message)
            End Try
            Return ResultRatio
        End Function

        ''' <summary>
        ''' True for items of four bytes or fewer and False for longer ones. A missing tag, or a
        ''' failed lookup, falls off the end and returns the default False.
        ''' </summary>
        Private Function IsPropertyItemAvailable_Uint32(ByVal Pid As Integer) As Boolean
            Try
                If IsPropertyDefined(Pid) Then
                    If _ImageBitmap.GetPropertyItem(Pid).Value.Length <= 4 Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, f.hx.dvx(), f.hx.dwl(), ex.Message)
            End Try
        End Function


        '~~~ Enumeration Properties ~~~
        Public ReadOnly Property ColorRepresentation() As ColorRepresentations
            Get
                ' Reads the same tag, 0xA001, as ColorSpace but maps it onto ColorRepresentations.
                If IsPropertyDefined(&HA001) Then
                    Dim Value As UInt16 = GetPropertyUInt16(&HA001, 0)
                    ' Value is declared with the enum's underlying type because Enum.IsDefined
                    ' throws ArgumentException when the boxed value's type differs from it. The
                    ' other enum getters follow the same rule.
                    If [Enum].IsDefined(GetType(ColorRepresentations), Value) Then
                        ' Going by name and back turns the number into the matching enum member; a
                        ' stored 1 gives sRGB.
                        Return CType([Enum].Parse(GetType(ColorRepresentations), [Enum].GetName(GetType(ColorRepresentations), Value)), ColorRepresentations)
                    Else
                        ' Any unmatched value, such as 65535, is reported as Uncaliberated.
                        Return ColorRepresentations.Uncaliberated
                    End If
                Else
                    Return ColorRepresentations.NA
                End If
            End Get
        End Property

        ''' <summary>
        ''' The tag is not checked first, so a missing tag reads as 0 and is reported as
        ''' PerceptualIntent.
        ''' </summary>
        Public ReadOnly Property SrgbRenderingIntent() As SRGBRenderingIntents
            Get
                ' Only the first byte of the item is read.
                Dim Value As Byte = GetPropertyByte(&H303, 0)
                If [Enum].IsDefined(GetType(SRGBRenderingIntents), Value) Then
                    Return CType([Enum].Parse(GetType(SRGBRenderingIntents), [Enum].GetName(GetType(SRGBRenderingIntents), Value)), SRGBRenderingIntents)
                Else
                    Return SRGBRenderingIntents.Other
                End If
            End Get
        End Property

        ''' <summary>
        ''' The thumbnail format tag is read as four bytes. An item shorter than four bytes is
        ''' logged by Access_Uint32 and read as 0, which matches no member and gives Unknown.
        ''' </summary>
        Public ReadOnly Property ThumbnailFormat() As ThumbnailFormats
            Get
                If IsPropertyDefined(&H5012) Then
                    Dim Value As UInt32 = GetPropertyUInt32(&H5012, 0)
                    If [Enum].IsDefined(GetType(ThumbnailFormats), Value) Then
                        Return CType([Enum].Parse(GetType(ThumbnailFormats), [Enum].GetName(GetType(ThumbnailFormats), Value)), ThumbnailFormats)
                    Else
                        Return ThumbnailFormats.Unknown
                    End If
                Else
                    Return ThumbnailFormats.NA
                End If
            End Get
        End Property

        Public ReadOnly Property HalftoneScreen() As HalftoneScreens
            Get
                If IsPropertyDefined(&H500F) Then
                    ' Only the first byte is read and then widened to UInteger, so that IsDefined
                    ' sees the enum's underlying type.
                    Dim Value As UInteger = GetPropertyByte(&H500F, 0)
                    If [Enum].IsDefined(GetType(HalftoneScreens), Value) Then
                        Return CType([Enum].Parse(GetType(HalftoneScreens), [Enum].GetName(GetType(HalftoneScreens), Value)), HalftoneScreens)
                    Else
                        Return HalftoneScreens.UnKnown
                    End If
                Else
                    Return HalftoneScreens.UnKnown
                End If
            End Get
        End Property

#Region "Property Setters"

        ''' <summary>
        ''' Sits in the setter region but has no setter; only the stored sensing method is read.
        ''' </summary>
        Public ReadOnly Property SensingMethod() As SensingMethods
            Get
                If IsPropertyDefined(&HA217) Then
                    Dim Value As UInt16 = GetPropertyUInt16(&HA217, 0)
                    If [Enum].IsDefined(GetType(SensingMethods), Value) Then
                        Return CType([Enum].Parse(GetType(SensingMethods), [Enum].GetName(GetType(SensingMethods), Value)), SensingMethods)
                    Else
                        ' Stored values with no member, including 6, come back as Reserved.
                        Return SensingMethods.Reserved
                    End If
                Else
                    Return SensingMethods.NA
                End If
            End Get

        End Property

        ''' <summary>
        ''' sets the EquipmentMaker 
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property EquipmentMake() As String
            Get
                ' Its setter writes the maker name as ASCII and immediately saves the file.
                Return GetPropertyString(&H10F)
            End Get
            Set(ByVal Value As String)
                SetPropertyString(TagNames.EquipmentMake, Value, ImageTypes.AsciiString, FileInfo.FullName)
            End Set
        End Property

        Public ReadOnly Property ICCProfileDescriptor() As String
            Get
                Return GetPropertyString(&H302)
            End Get
        End Property


        Public ReadOnly Property InkNames() As String
            Get
                ' Passing Nothing explicitly gives the same result as omitting the default: a
                ' missing tag returns Nothing.
                Return GetPropertyString(&H14D, Nothing)
            End Get

        End Property


        Public ReadOnly Property PageName() As String
            Get
                Return GetPropertyString(&H11D, Nothing)
            End Get
        End Property

        Public Property ThumbnailEquipmentMake() As String
            Get
                Return GetPropertyString(&H5026, Nothing)
            End Get
            Set(ByVal Value As String)
                SetPropertyString(TagNames.ThumbnailEquipMake, Value, ImageTypes.AsciiString, FileInfo.FullName)
            End Set
        End Property

        ''' <summary>
        ''' Read-only here; no member writes the flash tag.
        ''' </summary>
        Public ReadOnly Property FlashMode() As FlashModes
            Get
                If IsPropertyDefined(&H9209) Then
                    Dim Value As UInt16 = GetPropertyUInt16(&H9209, 0)
                    If [Enum].IsDefined(GetType(FlashModes), Value) Then
                        Return CType([Enum].Parse(GetType(FlashModes), [Enum].GetName(GetType(FlashModes), Value)), FlashModes)
                    Else
                        ' Any flag combination not listed, such as a value with extra mode bits
                        ' set, is reported as Unknown.
                        Return FlashModes.Unknown
                    End If
                Else
                    Return FlashModes.NA
                End If
            End Get
        End Property

        ''' <summary>
        ''' Reading and writing go through different paths: the getter maps through
        ''' ExposurePrograms, and the setter writes the raw member number.
        ''' </summary>
        Public Property ExposureProgram() As ExposurePrograms
            Get
                If IsPropertyDefined(&H8822) Then
                    Dim Value As UInt16 = GetPropertyUInt16(&H8822, 0)
                    If [Enum].IsDefined(GetType(ExposurePrograms), Value) Then
                        Return CType([Enum].Parse(GetType(ExposurePrograms), [Enum].GetName(GetType(ExposurePrograms), Value)), ExposurePrograms)
                    Else
                        Return ExposurePrograms.Unknown
                    End If
                Else
                    Return ExposurePrograms.NA
                End If
            End Get

            Set(ByVal value As ExposurePrograms)
                ' The enum is converted to UInt16 and written as two bytes of type UnsignedShort,
                ' followed by a full save.
                SetPropertyInt16(TagNames.ExposureProgram, value, ImageTypes.UnsignedShort, FileInfo.FullName)
            End Set
        End Property

        ''' <summary>Orientation</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Orientation() As Orientations
            Get
                ' A stored 6 maps to RightTop; values outside 1 to 8 map to UnKnown, and a missing
                ' tag to NA.
                If IsPropertyDefined(&H112) Then
                    Dim Value As UInt16 = GetPropertyUInt16(&H112, 0)
                    If [Enum].IsDefined(GetType(Orientations), Value) Then
                        Return CType([Enum].Parse(GetType(Orientations), [Enum].GetName(GetType(Orientations), Value)), Orientations)
                    Else
                        Return Orientations.UnKnown
                    End If
                Else
                    Return Orientations.NA
                End If

            End Get

            Set(ByVal value As Orientations)
                ' Only the metadata tag changes; the pixels are not rotated, unlike RotateFlip.
                SetPropertyInt16(TagNames.Orientation, value, ImageTypes.UnsignedShort, FileInfo.FullName)
            End Set

        End Property

        '''<summary>Thumbnailorientation</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Thumbnailorientation() As ThumbnailOrientations
            Get
                ' Same mapping as Orientation, applied to thumbnail tag 0x5029.
                If IsPropertyDefined(&H5029) Then
                    Dim Value As UInt16 = GetPropertyUInt16(&H5029, 0)
                    If [Enum].IsDefined(GetType(ThumbnailOrientations), Value) Then
                        Return CType([Enum].Parse(GetType(ThumbnailOrientations), [Enum].GetName(GetType(ThumbnailOrientations), Value)), ThumbnailOrientations)
                    Else
                        Return ThumbnailOrientations.UnKnown
                    End If
                Else
                    Return ThumbnailOrientations.NA
                End If

            End Get

            Set(ByVal value As ThumbnailOrientations)
                SetPropertyInt16(TagNames.ThumbnailOrientation, value, ImageTypes.UnsignedShort, FileInfo.FullName)
            End Set
        End Property

        ''' <summary>FocalResUnit</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property FocalResUnit() As FocalResUnits
            Get
                ' A stored 2 maps to Inches and 3 to Centimeters; other values map to Unknown.
                If IsPropertyDefined(&HA210) Then
                    Dim Value As UInt16 = GetPropertyUInt16(&HA210, 0)
                    If [Enum].IsDefined(GetType(FocalResUnits), Value) Then
                        Return CType([Enum].Parse(GetType(FocalResUnits), [Enum].GetName(GetType(FocalResUnits), Value)), FocalResUnits)
                    Else
                        Return FocalResUnits.Unknown
                    End If
                Else
                    Return FocalResUnits.NA
                End If
            End Get

            Set(ByVal value As FocalResUnits)
                SetPropertyInt16(TagNames.FocalResUnit, value, ImageTypes.UnsignedShort, FileInfo.FullName)
            End Set
        End Property

        ''' <summary>LightSource</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property LightSource() As LightSources
            Get
                ' Light source values are matched exactly; a stored 255 maps to Other.
                If IsPropertyDefined(&H9208) Then
                    Dim Value As UInt16 = GetPropertyUInt16(&H9208, 0)
                    If [Enum].IsDefined(GetType(LightSources), Value) Then
                        Return CType([Enum].Parse(GetType(LightSources), [Enum].GetName(GetType(LightSources), Value)), LightSources)
                    Else
                        ' An unmatched value is reported as Unknown, the same as a stored 0.
                        Return LightSources.Unknown
                    End If
                Else
                    Return LightSources.NA
                End If
            End Get

            Set(ByVal value As LightSources)
                SetPropertyInt16(TagNames.LightSource, value, ImageTypes.UnsignedShort, FileInfo.FullName)
            End Set
        End Property

        ''' <summary>ResolutionXLengthUnit</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ResolutionXLengthUnit() As ResolutionXLengthUnits
            Get
                ' Only the getter does any work; the setter body is empty, so assigning this
                ' property changes nothing.
                If IsPropertyDefined(&H5003) Then
                    Dim Value As UInt16 = GetPropertyUInt16(&H5003, 0)
                    If [Enum].IsDefined(GetType(ResolutionXLengthUnits), Value) Then
                        Return CType([Enum].Parse(GetType(ResolutionXLengthUnits), [Enum].GetName(GetType(ResolutionXLengthUnits), Value)), ResolutionXLengthUnits)
                    Else
                        Return ResolutionXLengthUnits.UnKnown
                    End If
                Else
                    Return ResolutionXLengthUnits.NA
                End If
            End Get

            Set(ByVal value As ResolutionXLengthUnits)

            End Set
        End Property

        ''' <summary>ResolutionYLengthUnit</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ResolutionYLengthUnit() As ResolutionYLengthUnits
            Get
                If IsPropertyDefined(&H5004) Then
                    Dim Value As UInt16 = GetPropertyUInt16(&H5004, 0)
                    If [Enum].IsDefined(GetType(ResolutionYLengthUnits), Value) Then
                        Return CType([Enum].Parse(GetType(ResolutionYLengthUnits), [Enum].GetName(GetType(ResolutionYLengthUnits), Value)), ResolutionYLengthUnits)
                    Else
                        Return ResolutionYLengthUnits.UnKnown
                    End If
                Else
                    Return ResolutionYLengthUnits.NA
                End If

            End Get
            Set(ByVal value As ResolutionYLengthUnits)

            End Set
        End Property

        ''' <summary>MeteringMode</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property MeteringMode() As MeteringModes
            Get
                ' The getter returns NA only when the tag is absent; a stored 0 gives Unknown.
                If IsPropertyDefined(&H9207) Then
                    Dim Value As UInt16 = GetPropertyUInt16(&H9207, 0)
                    If [Enum].IsDefined(GetType(MeteringModes), Value) Then
                        Return CType([Enum].Parse(GetType(MeteringModes), [Enum].GetName(GetType(MeteringModes), Value)), MeteringModes)
                    Else
                        ' Unmatched values map to Unknown, which equals 0, the same member a
                        ' stored 0 maps to.
                        Return MeteringModes.Unknown ''not Reccomended
                    End If
                Else
                    Return MeteringModes.NA
                End If

            End Get

            Set(ByVal value As MeteringModes)
                SetPropertyInt16(TagNames.MeteringMode, value, ImageTypes.UnsignedShort, FileInfo.FullName)
            End Set
        End Property

#End Region 'Property Setters

#Region "Accessors"


        '''<summary>DateTimeOriginal</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property DateTimeOriginal() As DateTime
            Get
                Dim DateTimeOrg As DateTime
                Try

                    ' A missing tag, or text that does not match the f.hx.dxa() pattern, throws
                    ' inside ParseExact and leads to the fallback below.
                    DateTimeOrg = DateTime.ParseExact(GetPropertyString(&H9003), f.hx.dxa(), Nothing)
                Catch ex As Exception
                    ' DateTime.MinValue is the value callers can test to detect a missing or
                    ' unreadable original date.
                    DateTimeOrg = DateTime.MinValue
                End Try
                Return DateTimeOrg

            End Get
            Set(ByVal Value As DateTime)
                Try
                    ' Written with the same format string the getter parses, so a value set here
                    ' reads back. Any failure while formatting, writing or saving reaches the
                    ' caller as a plain Exception.
                    SetPropertyString(TagNames.DateTimeOrig, Value.ToString(f.hx.dxa()), ImageTypes.AsciiString, FileInfo.FullName)

                Catch ex As Exception
                    Throw New Exception(ex.Message)
                End Try
            End Set
        End Property


        '    0x8827
        Public Property ISO() As UInt16
            Get
                ' A missing tag reads as 0. Only the first unsigned short is read, even if the tag
                ' holds several values.
                Return GetPropertyUInt16(&H8827, 0)
            End Get
            Set(ByVal Value As UInt16)
                ' Written as a single two-byte value, which replaces any multi-value ISO tag with
                ' one entry.
                SetPropertyInt16(TagNames.ISOSpeed, Value, ImageTypes.UnsignedShort, FileInfo.FullName)
            End Set
        End Property

        ''' <summary>ThumbnailColorDepth</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ThumbnailColorDepth() As UInt16
            Get
                ' A missing tag reads as the default 0.
                Return GetPropertyUInt16(&H5015, 0)
            End Get
            Set(ByVal Value As UInt16)
                SetPropertyInt16(TagNames.ThumbnailColorDepth, Value, ImageTypes.UnsignedShort, FileInfo.FullName)
            End Set
        End Property

        ''' <summary>ThumbnailResolutionUnit</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        '   Thumbnail tags
        Public Property ThumbnailResolutionUnit() As ThumbnailResolutionUnits
            Get
                ' Stored values 2 and 3 map to inches and centimetres; a stored 0 and unmatched
                ' values both give Unknown.
                If IsPropertyDefined(&H5030) Then
                    Dim Value As UInt16 = GetPropertyUInt16(&H5030, 0)
                    If [Enum].IsDefined(GetType(ThumbnailResolutionUnits), Value) Then
                        Return CType([Enum].Parse(GetType(ThumbnailResolutionUnits), [Enum].GetName(GetType(ThumbnailResolutionUnits), Value)), ThumbnailResolutionUnits)
                    Else
                        ' Because Unknown is 0 in this enum, the fallback has the same number as a
                        ' stored zero.
                        Return ThumbnailResolutionUnits.Unknown
                    End If
                Else
                    Return ThumbnailResolutionUnits.NA
                End If
            End Get

            Set(ByVal value As ThumbnailResolutionUnits)
                SetPropertyInt16(TagNames.ThumbnailResolutionUnit, value, ImageTypes.UnsignedShort, FileInfo.FullName)
            End Set
        End Property

        ''' <summary>ThumbnailResolutionX</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ThumbnailResolutionX() As Double
            Get
                ' Read as an unsigned rational; a missing tag gives 0.
                Return GetPropertyRational(&H502D).ToDouble()
            End Get
            Set(ByVal Value As Double)
                SetPropertyRational(TagNames.ThumbnailResolutionX, Value, ImageTypes.UnsignedRational, FileInfo.FullName)
            End Set
        End Property

        ''' <summary>ThumbnailResolutionY</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ThumbnailResolutionY() As Double
            Get
                Return GetPropertyRational(&H502E).ToDouble()
            End Get
            Set(ByVal Value As Double)
                SetPropertyRational(TagNames.ThumbnailResolutionY, Value, ImageTypes.UnsignedRational, FileInfo.FullName)
            End Set
        End Property

        ''' <summary>PlanarConfig</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property PlanarConfig() As PlanarConfigs
            Get
                ' A stored 0 maps to Chunky and 1 to PlanarFormat; other values map to UnKnown.
                If IsPropertyDefined(&H11C) Then
                    Dim Value As UInt16 = GetPropertyUInt16(&H11C, 0)
                    If [Enum].IsDefined(GetType(PlanarConfigs), Value) Then
                        Return CType([Enum].Parse(GetType(PlanarConfigs), [Enum].GetName(GetType(PlanarConfigs), Value)), PlanarConfigs)
                    Else
                        Return PlanarConfigs.UnKnown
                    End If
                Else
                    Return PlanarConfigs.NA
                End If
            End Get
            Set(ByVal value As PlanarConfigs)
                SetPropertyInt16(TagNames.PlanarConfig, value, ImageTypes.UnsignedShort, FileInfo.FullName)
            End Set
        End Property


        ''' <summary>
        ''' Same mapping as PlanarConfig for the thumbnail tag 0x502F.
        ''' </summary>
        Public Property ThumbnailPlanarConfig() As ThumbnailPlanarConfigs
            Get
                If IsPropertyDefined(&H502F) Then
                    Dim Value As UInt16 = GetPropertyUInt16(&H502F, 0)

                    If [Enum].IsDefined(GetType(ThumbnailPlanarConfigs), Value) Then
                        Return CType([Enum].Parse(GetType(ThumbnailPlanarConfigs), [Enum].GetName(GetType(ThumbnailPlanarConfigs), Value)), ThumbnailPlanarConfigs)
                    Else
                        Return ThumbnailPlanarConfigs.UnKnown
                    End If
                Else
                    Return ThumbnailPlanarConfigs.NA
                End If
            End Get
            Set(ByVal value As ThumbnailPlanarConfigs)
                SetPropertyInt16(TagNames.ThumbnailPlanarConfig, value, ImageTypes.UnsignedShort, FileInfo.FullName)
            End Set
        End Property


        Public Property PageNumber() As UInt16
            Get
                ' Only the first unsigned short is returned, so an item holding two shorts yields
                ' just the first.
                Return GetPropertyUInt16(&H129)
            End Get
            Set(ByVal Value As UInt16)
                ' Written as one two-byte value, so an existing two-value page tag is replaced
                ' with a single value.
                SetPropertyInt16(TagNames.PageNumber, Value, ImageTypes.UnsignedShort, FileInfo.FullName)
            End Set
        End Property


        Public Property SubjectLoc() As UInt16
            Get
                ' Reads only the first unsigned short of the subject location tag.
                Return GetPropertyUInt16(&HA214)
            End Get
            Set(ByVal Value As UInt16)
                SetPropertyInt16(TagNames.SubjectLocation, Value, ImageTypes.UnsignedShort, FileInfo.FullName)
            End Set
        End Property

        Public Property JPEGQualityCount() As UInt16
            Get
                Return GetPropertyUInt16(&H5010)
            End Get

            Set(ByVal value As UInt16)

            End Set
        End Property

        Public Property ThumbnailBitsPerSampleCount() As UInt16
            Get
                Return GetPropertyUInt16(&H5022)
            End Get

            Set(ByVal value As UInt16)

            End Set
        End Property

        ''' <summary>
        ''' Same tag as ColorRepresentation; the setter body is empty, so assigning this property
        ''' does nothing.
        ''' </summary>
        Public Property ColorSpace() As ColorSpaces
            Get
                If IsPropertyDefined(&HA001) Then
                    Dim Value As UInt16 = GetPropertyUInt16(&HA001, 0)
                    If [Enum].IsDefined(GetType(ColorSpaces), Value) Then
                        Return CType([Enum].Parse(GetType(ColorSpaces), [Enum].GetName(GetType(ColorSpaces), Value)), ColorSpaces)
                    Else
                        ' Unmatched values, including a stored 255, map to reserved.
                        Return ColorSpaces.reserved
                    End If
                Else
                    Return ColorSpaces.NA
                End If
            End Get
            Set(ByVal value As ColorSpaces)

            End Set
        End Property


        Public Property ExtraSamples() As UInt16
            Get
                ' Only the first unsigned short is returned.
                Return GetPropertyUInt16(&H152)
            End Get
            Set(ByVal Value As UInt16)
                SetPropertyInt16(TagNames.ExtraSamples, Value, ImageTypes.UnsignedShort, FileInfo.FullName)
            End Set
        End Property


        Public Property ThumbnailPhotometricInterp() As UInt16
            Get
                Return GetPropertyUInt16(&H5024)
            End Get
            Set(ByVal value As UInt16)

            End Set
        End Property


        Public Property ThumbnailSamplesPerPixelCount() As UInt16
            Get
                Return GetPropertyUInt16(&H502A)
            End Get
            Set(ByVal value As UInt16)

            End Set
        End Property
        Public Property ThumbnailPlanesCount() As UInt16
            Get
                Return GetPropertyUInt16(&H5016)
            End Get
            Set(ByVal Value As UInt16)

            End Set
        End Property


        Public Property PrintFlagsBleedWidthScale() As UInt16
            Get
                Return GetPropertyUInt16(&H5009)
            End Get
            Set(ByVal value As UInt16)

            End Set
        End Property


        Public Property PrintFlagsBleedWidth() As UInt32
            Get
                ' Nothing converts to 0 here, so a missing tag reads as 0.
                Return GetPropertyUInt32(&H5008, Nothing)
            End Get
            Set(ByVal value As UInt32)

            End Set
        End Property


        Public Property PrintFlagsVersion() As UInt16
            Get
                Return GetPropertyUInt16(&H5006)
            End Get
            Set(ByVal value As UInt16)

            End Set
        End Property

#End Region 'Accessors

        Public Property SampleFormatCount() As UInt16
            Get
                Return GetPropertyUInt16(&H153)
            End Get
            Set(ByVal Value As UInt16)

            End Set
        End Property

        ''' <summary>YCbCrSubsampling</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property YCbCrSubsampling() As String
            Get
                ' Tag 530 is formatted as two shorts joined by text, for example "2", text, "1".
                Return GetPropertyRatio(530)

            End Get
            Set(ByVal value As String)

            End Set
        End Property

        ''' <summary>ThumbnailYCbCrSubsampling</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ThumbnailYCbCrSubsampling() As String
            Get
                ' Same two-short formatting as YCbCrSubsampling, applied to the thumbnail tag.
                Return GetPropertyRatio(&H5038)
            End Get
            Set(ByVal value As String)

            End Set
        End Property

        ''' <summary>ThumbnailYCbCrPositioning</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ThumbnailYCbCrPositioning() As String
            Get
                ' The UInt16 is converted to its decimal text for the String return type.
                Return GetPropertyUInt16(&H5039)
            End Get
            Set(ByVal value As String)

            End Set
        End Property

        ''' <summary>PixXDim</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property PixXDim() As Object

            Get
                ' CheckSmallItem chooses the width: two bytes or fewer are read as UInt16, and
                ' anything longer as UInt32. The value is boxed as Object, so callers see either
                ' runtime type.
                If CheckSmallItem(&HA002) Then
                    Return (GetPropertyUInt16(&HA002, Nothing))
                Else
                    ' A missing tag also lands here, because CheckSmallItem returns False when the
                    ' tag is absent, and the result is then a boxed UInteger 0.
                    Return (GetPropertyUInt32(&HA002, Nothing))
                End If

            End Get
            Set(ByVal Value As Object)
                ' The Object is converted to UInt16 on the call, so values above 65535 throw
                ' OverflowException, which is wrapped. The tag is always written as two bytes.
                SetPropertyInt16(TagNames.PixXDim, Value, ImageTypes.UnsignedShort, FileInfo.FullName)
            End Set
        End Property

        ''' <summary>PixYDim</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property PixYDim() As Object
            Get
                ' Same width selection as PixXDim, applied to the Y dimension tag.
                If CheckSmallItem(&HA003) Then
                    Return GetPropertyUInt16(&HA003, Nothing)
                Else
                    Return GetPropertyUInt32(&HA003, Nothing)
                End If
            End Get
            Set(ByVal Value As Object)
                SetPropertyInt16(TagNames.PixYDim, Value, ImageTypes.UnsignedShort, FileInfo.FullName)
            End Set
        End Property

        ''' <summary>FileSource</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property FileSource() As FileSources
            Get
                If IsPropertyDefined(&HA300) Then
                    ' GetPropertyInteger reads only the first byte, so a stored byte 3 maps to
                    ' DigitalImage.
                    Dim Value As Integer = GetPropertyInteger(&HA300, 0)
                    If [Enum].IsDefined(GetType(FileSources), Value) Then
                        Return CType([Enum].Parse(GetType(FileSources), [Enum].GetName(GetType(FileSources), Value)), FileSources)
                    Else
                        Return FileSources.unknown
                    End If
                Else
                    Return FileSources.NA
                End If
            End Get
            Set(ByVal Value As FileSources)
                ' Writes two bytes under the Undefined type code, so DigitalImage is stored as 03
                ' 00.
                SetPropertyInt16(TagNames.FileSource, CType(Value, UInt16), ImageTypes.Undefined, FileInfo.FullName)
            End Set
        End Property


        ''' <summary>HalftoneLPIUnit</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property HalftoneLPIUnit() As HalftoneLPIUnits
            Get
                ' A stored 1 maps to LinesPerInch and 2 to LinesPerCentimeter; other values map to
                ' UnKnown.
                If IsPropertyDefined(&H500B) Then
                    Dim Value As UInt16 = GetPropertyUInt16(&H500B, 0)
                    If [Enum].IsDefined(GetType(HalftoneLPIUnits), Value) Then
                        Return CType([Enum].Parse(GetType(HalftoneLPIUnits), [Enum].GetName(GetType(HalftoneLPIUnits), Value)), HalftoneLPIUnits)
                    Else
                        Return HalftoneLPIUnits.UnKnown
                    End If
                Else
                    Return HalftoneLPIUnits.NA
                End If
            End Get

        End Property

        ''' <summary>HalftoneShape</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property HalftoneShape() As HalftoneShapes
            Get
                ' Stored values are matched exactly; shapes 0 to 4 and 6 have members.
                If IsPropertyDefined(&H500D) Then
                    Dim Value As UInt16 = GetPropertyUInt16(&H500D, 0)
                    If [Enum].IsDefined(GetType(HalftoneShapes), Value) Then
                        Return CType([Enum].Parse(GetType(HalftoneShapes), [Enum].GetName(GetType(HalftoneShapes), Value)), HalftoneShapes)
                    Else
                        Return HalftoneShapes.UnKnown
                    End If
                Else
                    Return HalftoneShapes.NA
                End If
            End Get
        End Property


        ''' <summary>GrayResponseUnit</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property GrayResponseUnit() As GrayResponseUnits
            Get
                ' Maps stored 0 to 3 to the response units; anything else maps to UnKnown.
                If IsPropertyDefined(&H122) Then
                    Dim Value As UInt16 = GetPropertyUInt16(&H122, 0)
                    If [Enum].IsDefined(GetType(GrayResponseUnits), Value) Then
                        Return CType([Enum].Parse(GetType(GrayResponseUnits), [Enum].GetName(GetType(GrayResponseUnits), Value)), GrayResponseUnits)
                    Else
                        Return GrayResponseUnits.UnKnown
                    End If
                Else
                    Return GrayResponseUnits.NA
                End If
            End Get

        End Property

        ''' <summary>CompConfig</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property CompConfig() As CompConfigs
            Get
                If IsPropertyDefined(&H9101) Then
                    ' A defined tag always has some bytes, so the loop below runs at least once.
                    Dim CompConfigBytes As Byte() = GetPropertyBytes(&H9101)
                    ' Collects the non-zero bytes as a decimal number built digit by digit.
                    Dim ResultCompConfig As Integer = 0
                    For i As Integer = 0 To CompConfigBytes.Length - 1
                        ' Zero bytes are skipped, so 1,2,3,0 and 0,1,2,3 both give 123.
                        If CompConfigBytes(i) <> 0 Then
                            ' Each step joins the number so far with the byte as text and converts
                            ' back to Integer: 1,2,3 gives 1, then 12, then 123, which is 0x7B,
                            ' YCbCr.
                            ResultCompConfig = CStr(ResultCompConfig) & CStr(CompConfigBytes(i))
                        End If
                    Next

                    ' A combination that produces neither 123 nor 456, such as 1,2,0,0 giving 12,
                    ' is reported as Unknown.
                    If [Enum].IsDefined(GetType(CompConfigs), ResultCompConfig) Then
                        Return CType([Enum].Parse(GetType(CompConfigs), [Enum].GetName(GetType(CompConfigs), ResultCompConfig)), CompConfigs)
                    Else
                        Return CompConfigs.Unknown
                    End If
                Else
                    Return CompConfigs.NA
                End If


            End Get
            Set(ByVal value As CompConfigs)
                'read only property 
            End Set
        End Property

        ''' <summary>Spatial Frequency Response. 0xa20c(Tiff Tag)</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property SpatialFRLength() As UInt16
            Get
                If IsPropertyDefined(&HA20C) Then
                    ' Returns the byte length of the tag; a missing tag falls off the end and
                    ' returns 0.
                    Return CType(GetPropertyBytes(&HA20C).Length, UInt16)
                End If
            End Get
            Set(ByVal value As UInt16)

            End Set
        End Property

        '    0x103
        ''' <summary>Compression</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Compression() As UInt16

            Get
                ' Only the first unsigned short is read; a missing tag gives 0.
                Return GetPropertyUInt16(&H103)
            End Get
            Set(ByVal Value As UInt16)
                SetPropertyInt16(TagNames.Compression, Value, ImageTypes.UnsignedShort, FileInfo.FullName)
            End Set
        End Property

        ''' <summary>JPEGInterFormat</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property JPEGInterFormat As UInt32
            Get
                ' A missing tag reads as 0, and an item shorter than four bytes is logged and also
                ' read as 0.
                Return GetPropertyUInt32(&H201, Nothing)
            End Get
            Set(ByVal Value As UInt32)
                ' Written as four bytes of type UnsignedLong by SetPropertyInt32, followed by a
                ' full save.
                SetPropertyInt32(TagNames.JPEGInterFormat, Value, ImageTypes.UnsignedLong, FileInfo.FullName)
            End Set
        End Property


        '    0x202
        ''' <summary>JPEGInterLength</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property JPEGInterLength As UInt32
            Get
                Return GetPropertyUInt32(&H202, Nothing)
            End Get
            Set(ByVal Value As UInt32)
                SetPropertyInt32(TagNames.JPEGInterLength, Value, ImageTypes.UnsignedLong, FileInfo.FullName)
            End Set
        End Property


        '    0x200
        ''' <summary>JPEGProc</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property JPEGProc() As UInt16
            Get
                ' These JPEG-related getters each return the first unsigned short of their tag, or
                ' 0 when it is missing.
                Return GetPropertyUInt16(&H200)
            End Get

        End Property


        '    0x206
        ''' <summary>JPEGPointTransformsCount</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property JPEGPointTransformsCount() As UInt16
            Get
                Return GetPropertyUInt16(&H206)
            End Get

        End Property


        '    0x203
        ''' <summary>JPEGRestartIntervalCount</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property JPEGRestartIntervalCount() As UInt16
            Get
                Return GetPropertyUInt16(&H203)
            End Get

        End Property


        '    0x205
        ''' <summary>JPEGLosslessPredictorsCount</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property JPEGLosslessPredictorsCount() As UInt16
            Get
                Return GetPropertyUInt16(&H205)
            End Get

        End Property


        '    0x106
        ''' <summary>PhotometricInterp</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property PhotometricInterp() As UInt16
            Get
                Return GetPropertyUInt16(&H106)
            End Get

        End Property


        '    0x107
        ''' <summary>ThreshHolding</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ThreshHolding() As UInt16
            Get
                Return GetPropertyUInt16(&H107)
            End Get

        End Property


        ' 0x5111
        ''' <summary>PixelPerUnitX</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property PixelPerUnitX() As UInt32
            Get
                ' Read as four bytes; if the item is shorter, Access_Uint32 logs the error and
                ' returns 0.
                Return GetPropertyUInt32(&H5111, Nothing)
            End Get
        End Property

        ''' <summary>GpsIFD</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property GpsIFDOffset() As UInt32
            Get
                ' Returns the raw four-byte value stored under the GPS IFD id; the class does not
                ' follow it as an offset.
                Return GetPropertyUInt32(&H8825, Nothing)
            End Get
        End Property


        '    0x120
        ''' <summary>FreeOffset</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property FreeOffset() As UInt32
            Get
                Return GetPropertyUInt32(&H120, Nothing)
            End Get

        End Property


        Public ReadOnly Property JPEGDCTables() As UInt32
            Get
                Return GetPropertyUInt32(&H208, Nothing)
            End Get
        End Property


        Public ReadOnly Property JPEGQTables() As UInt32
            Get
                Return GetPropertyUInt32(&H207, Nothing)
            End Get
        End Property


        Public ReadOnly Property T4Option() As UInt32
            Get
                Return GetPropertyUInt32(&H124, Nothing)
            End Get
        End Property


        Public ReadOnly Property T6Option() As UInt32
            Get
                Return GetPropertyUInt32(&H125, Nothing)
            End Get
        End Property


        '    0x5017
        ''' <summary>ThumbnailRawBytes</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ThumbnailRawBytes() As UInt32
            Get
                Return GetPropertyUInt32(&H5017, Nothing)
            End Get
        End Property


        '    0x500e
        ''' <summary>HalftoneMisc</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property HalftoneMisc() As UInt32
            Get
                Return GetPropertyUInt32(&H500E, Nothing)
            End Get

        End Property


        '    0xa005
        ''' <summary>InteropOffset</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property InteropOffset() As UInt32
            Get
                Return GetPropertyUInt32(&HA005, Nothing)
            End Get
        End Property


        '    0x209
        ''' <summary>JPEGACTables</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property JPEGACTables() As UInt32
            Get
                Return GetPropertyUInt32(&H209, Nothing)
            End Get
        End Property


        ''' <summary>NumberOfImageFrames</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property NumberOfImageFrames() As UInt32
            Get

                ' Reads id 0x5100, the value TagNames names FrameDelay, as one unsigned 32-bit
                ' number from its first four bytes.
                Return GetPropertyUInt32(&H5100)
            End Get

        End Property

        Public ReadOnly Property FreeByteCounts() As UInt32
            Get
                Return GetPropertyUInt32(&H121)
            End Get
        End Property


        Public ReadOnly Property PixelPerUnitY() As UInt32
            Get
                Return GetPropertyUInt32(&H5112)
            End Get
        End Property


        Public ReadOnly Property ThumbnailWidth() As Object
            Get
                ' Chooses UInt16 or UInt32 by the item's length, as PixXDim does; the result is
                ' boxed.
                If CheckSmallItem(&H5013) Then
                    Return GetPropertyUInt16(&H5013) ' Only have 2 bytes of datas
                Else
                    Return GetPropertyUInt32(&H5013)
                End If
            End Get
        End Property

        Public ReadOnly Property ThumbnailRowsPerStripCount() As Object
            Get

                ' The decimal id 20523 is the same as TagNames.ThumbnailRowsPerStrip.
                If CheckSmallItem(20523) Then
                    Return GetPropertyUInt16(20523, Nothing) ' Only have 2 bytes of datas
                Else
                    Return GetPropertyUInt32(20523, Nothing)
                End If
            End Get
        End Property

        Public ReadOnly Property ThumbnailStripBytesCount() As Object
            Get
                If CheckSmallItem(20524) Then
                    Return GetPropertyUInt16(20524, Nothing) ' Only have 2 bytes of datas
                Else
                    Return GetPropertyUInt32(20524, Nothing)
                End If
            End Get
        End Property

        Public ReadOnly Property ThumbnailSize() As UInt32
            Get
                ' The UInt16 branch is widened to UInt32 for the return type, so callers see a
                ' UInt32 either way.
                If CheckSmallItem(&H5018) Then
                    Return GetPropertyUInt16(&H5018)
                Else
                    Return GetPropertyUInt32(&H5018)
                End If
            End Get
        End Property

        Public ReadOnly Property TileOffset() As UInt32
            Get
                Return GetPropertyUInt32(324, Nothing)
            End Get
        End Property

        Public ReadOnly Property ThumbnailCompressedSize() As UInt32
            Get
                Return GetPropertyUInt32(&H5019, Nothing)
            End Get
        End Property

        ''' <summary>NewSubfileType</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property NewSubfileType() As UInt32
            Get
                Return GetPropertyUInt32(&HFE, Nothing)
            End Get
        End Property

        '    0x00ff
        ''' <summary>SubfileType</summary>
        Public ReadOnly Property SubfileType() As UInt16
            Get
                Return GetPropertyUInt16(&HFF, Nothing)
            End Get
        End Property

        '    0x5014
        Public ReadOnly Property ThumbnailHeight() As Object
            Get
                If CheckSmallItem(20500) Then
                    Return GetPropertyUInt16(&H5014)
                Else
                    Return GetPropertyUInt32(&H5014)
                End If
            End Get
        End Property

        '' 0x102
        Public ReadOnly Property BitsPerSample() As UInt16
            Get
                Return GetPropertyUInt16(&H102)
            End Get
        End Property

        ''' <summary>Predictor</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Predictor() As UInt16
            Get
                Return GetPropertyUInt16(&H13D)
            End Get
        End Property

        ''' <summary>SamplesPerPixel</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property SamplesPerPixel() As UInt16
            Get
                Return GetPropertyUInt16(&H115, Nothing)
            End Get
        End Property

        ''' <summary>YCbCrPositioning</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property YCbCrPositioning() As UInt16
            Get
                Return GetPropertyUInt16(&H213, Nothing)
            End Get
        End Property


        '    0x5110
        ''' <summary>PixelUnit</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property PixelUnit() As UInt16
            Get
                Return GetPropertyByte(&H5110, 0)
            End Get

        End Property

        '    0x0111
        ''' <summary>StripOffsets</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property StripOffsets() As Object
            Get
                ' For a multi-strip image the item is longer than two bytes, so only the first
                ' strip offset is returned, read from the first four bytes.
                If CheckSmallItem(&H111) Then
                    Return GetPropertyUInt16(&H111)
                Else
                    Return GetPropertyUInt32(&H111)
                End If
            End Get

        End Property

        ''' <summary>TileWidth</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property TileWidth() As Object
            Get
                'to get tile width
                If CheckSmallItem(&H142) Then
                    ' Width chosen by item length as elsewhere; a missing tag gives a boxed
                    ' UInteger 0.
                    Return GetPropertyUInt16(&H142)
                Else
                    Return GetPropertyUInt32(&H142)
                End If
            End Get

        End Property
        ''' <summary>TileLength</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property TileLength() As Object

            Get
                'to get tile Length
                If CheckSmallItem(&H143) Then
                    Return GetPropertyUInt16(&H143)
                Else
                    Return GetPropertyUInt32(&H143)
                End If


            End Get

        End Property

        Public ReadOnly Property TileByteCounts() As Object
            '    0x145

            Get
                'to get Tilebytecounts
                If CheckSmallItem(&H145) Then
                    Return GetPropertyUInt16(&H145)
                Else
                    Return GetPropertyUInt32(&H145)
                End If
            End Get
        End Property

        ''' <summary>ThumbnailStripOffsets</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        '    0x5028
        Public ReadOnly Property ThumbnailStripOffsets() As UInt16
            Get
                If CheckSmallItem(&H5028) Then
                    Return GetPropertyUInt16(&H5028)
                Else
                    Return GetPropertyUInt32(&H5028)
                End If
            End Get

        End Property

        ''' <summary>
        ''' Returns the item's byte array; a missing tag returns a one-byte array holding 0, not an
        ''' empty array.
        ''' </summary>
        Public ReadOnly Property Luminance() As Byte()
            Get
                Return GetPropertyBytes(&H5090)
            End Get
        End Property


        ''' <summary>
        ''' GPS id 0. Like the other byte getters, it returns a single zero byte when the tag is
        ''' missing.
        ''' </summary>
        Public ReadOnly Property GPsver() As Byte()
            Get
                Return GetPropertyBytes(&H0)
            End Get
        End Property


        Public ReadOnly Property chrominance() As Byte()
            Get
                Return GetPropertyBytes(&H5091)
            End Get
        End Property


        '    0x108
        Public ReadOnly Property CellWidth() As UInt16
            Get
                ' Only the first unsigned short is read; a missing tag gives 0.
                Return GetPropertyUInt16(&H108)
            End Get

        End Property

        '    0x109
        Public ReadOnly Property CellHeight() As UInt16
            Get
                Return GetPropertyUInt16(&H109)
            End Get

        End Property


        '' '    0x10a
        Public ReadOnly Property FillOrder() As UInt16
            Get
                Return GetPropertyUInt16(&H10A)
            End Get

        End Property


        '   0x0118
        ''' <summary>MinSampleValue</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property MinSampleValue() As UInt16
            Get
                ' Only the first sample's minimum is returned when the tag holds one value per
                ' sample.
                Return GetPropertyUInt16(&H118, Nothing)
            End Get
        End Property


        '    0x123
        ''' <summary>GrayResponseCurve</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property GrayResponseCurve() As UInt16
            Get
                Return GetPropertyUInt16(&H123)
            End Get
        End Property


        '   0x012d
        ''' <summary>TransferFunction</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property TransferFunction() As UInt16
            Get
                Return GetPropertyUInt16(301)
            End Get
        End Property


        '    0x5101
        ''' <summary>AnimationLoopCount</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property AnimationLoopCount() As UInt16
            Get
                ' Loop count read as one unsigned short; a missing tag gives 0.
                Return GetPropertyUInt16(&H5101)
            End Get

        End Property

        '    0x5031
        ''' <summary>ThumbnailTransferFunction</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ThumbnailTransferFunction() As UInt16
            Get
                Return GetPropertyUInt16(20529)
            End Get

        End Property


        ''' <summary>InkSet</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property InkSet() As UInt16
            Get
                Return GetPropertyUInt16(332)
            End Get

        End Property

        Public ReadOnly Property ColorMap() As UInt16
            '    0x140

            Get

                ' Only the first entry of the colour map is returned; the rest of the table is not
                ' read.
                Return GetPropertyUInt16(&H140)

            End Get

        End Property


        '    0x119
        ''' <summary>MaxSampleValue</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property MaxSampleValue() As UInt16
            Get
                Return GetPropertyUInt16(281)
            End Get

        End Property

        '    0x14e
        ''' <summary>NumberOfInks</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property NumberOfInks() As UInt16
            Get
                Return GetPropertyUInt16(&H14E)
            End Get

        End Property



        ''' <summary>StripBytesCount</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property StripBytesCount() As Object

            Get
                ' The test uses decimal 279 and the reads use &H117, which are the same id.
                If CheckSmallItem(279) Then
                    Return (GetPropertyUInt16(&H117)) 'Only have 2 bytes of datas
                Else
                    Return (GetPropertyUInt32(&H117))
                End If
            End Get
        End Property
        '    0x116
        ''' <summary>RowsPerStrip</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property RowsPerStrip() As Object

            Get

                ' For multi-byte items the first four bytes are read as UInt32; otherwise a UInt16
                ' is read.
                If CheckSmallItem(&H116) Then
                    Return (GetPropertyUInt16(&H116)) ' Only have 2 bytes of datas
                Else
                    Return (GetPropertyUInt32(&H116))
                End If


            End Get

        End Property

        '    0x141
        ''' <summary>HalftoneHints</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property HalftoneHints() As UInt16
            Get
                ' Nothing converts to a default of 0 for a missing tag.
                Return GetPropertyUInt16(&H141, Nothing)
            End Get
        End Property

        Public ReadOnly Property ThumbnailCompression() As UInt16
            '    0x5023
            Get
                Return (GetPropertyUInt16(20515, Nothing))


            End Get

        End Property


        Public ReadOnly Property ResolutionUnit() As ResolutionUnits 'Single Reading
            Get
                If IsPropertyDefined(&H128) Then
                    ' A missing or unmatched unit gives NA or Unknown; ResolutionX and ResolutionY
                    ' read the same tag directly.
                    Dim Value As UInt16 = GetPropertyUInt16(&H128, Nothing)
                    If [Enum].IsDefined(GetType(ResolutionUnits), Value) Then
                        Return CType([Enum].Parse(GetType(ResolutionUnits), [Enum].GetName(GetType(ResolutionUnits), Value)), ResolutionUnits)
                    Else
                        Return ResolutionUnits.Unknown
                    End If
                Else
                    Return ResolutionUnits.NA
                End If
            End Get

        End Property


        Public ReadOnly Property ImageTitle() As String
            Get
                ' These string getters pass Nothing explicitly, which matches the default, so a
                ' missing tag returns Nothing.
                Return GetPropertyString(&H320, Nothing)
            End Get
        End Property

        Public ReadOnly Property HostComputer() As String
            '    0x13c
            Get
                Return GetPropertyString(316, Nothing)
            End Get

        End Property

        Public ReadOnly Property TargetPrinter() As String
            '    0x151
            Get
                Return GetPropertyString(337, Nothing)
            End Get

        End Property


        Public ReadOnly Property Artist() As String
            Get
                ' Decoded as ASCII; a multi-part artist value comes back as one string with any
                ' separating bytes decoded too.
                Return GetPropertyString(315, Nothing)
            End Get

        End Property


        Public ReadOnly Property SpectralSense() As String

            Get
                Return GetPropertyString(34852, Nothing)
            End Get

        End Property


        '   0x010e
        Public ReadOnly Property Description() As String
            Get
                Return GetPropertyString(&H10E)
            End Get

        End Property


        Public ReadOnly Property SubjectDistance() As Double
            Get
                ' Read as an unsigned rational; a missing tag gives 0.
                Return GetPropertyRational(37382).ToDouble

            End Get

        End Property

        Public ReadOnly Property GpsGpsTime() As String

            Get


                ' Formats hours, minutes and seconds with the GPSTimeNotations suffixes; a tag
                ' with a single rational returns Nothing.
                Return GetPropertyGPSTimeRational(7)

            End Get

        End Property


        '    0x0008
        Public ReadOnly Property GpsGpsSatellites() As String
            Get
                ' GPS text tags are read by number through the same lookup as the main tags.
                Return GetPropertyString(8, Nothing)
            End Get

        End Property


        '   0x0009
        Public ReadOnly Property GpsGpsStatus() As String
            Get
                Return GetPropertyString(9, Nothing)
            End Get

        End Property


        '    0x000a
        Public ReadOnly Property GpsGpsMeasureMode() As String
            Get
                Return GetPropertyString(10, Nothing)
            End Get

        End Property


        '    0x000c
        Public ReadOnly Property GpsSpeedRef() As String
            Get
                Return GetPropertyString(12, Nothing)
            End Get

        End Property


        '   0x0010
        Public ReadOnly Property GpsImgDirRef() As String
            Get
                Return GetPropertyString(16, Nothing)
            End Get

        End Property


        '   0x0013
        Public ReadOnly Property GpsDestLatRef() As String
            Get
                Return GetPropertyString(19, Nothing)
            End Get

        End Property


        '   0x0015
        Public ReadOnly Property GpsDestLongRef() As String
            Get
                Return GetPropertyString(21, Nothing)
            End Get

        End Property


        '    0x0019
        Public ReadOnly Property GpsDestDistRef() As String
            Get
                Return GetPropertyString(25, Nothing)
            End Get

        End Property


        '    0x0017
        Public ReadOnly Property GpsDestBearRef() As String
            Get
                Return GetPropertyString(23, Nothing)
            End Get

        End Property


        '   0x0012
        Public ReadOnly Property GpsMapDatum() As String
            Get
                Return GetPropertyString(18, Nothing)
            End Get

        End Property


        '   0x000e
        Public ReadOnly Property GpsTrackRef() As String
            Get
                Return GetPropertyString(14, Nothing)
            End Get

        End Property


        '    0x0006
        Public ReadOnly Property GPSAltitude() As String

            Get
                ' The altitude quotient is concatenated with the text from f.hx.dxc(); a missing
                ' tag gives 0 followed by that text.
                Return GetPropertyRational(6).ToDouble & f.hx.dxc()
            End Get

        End Property


        '   0x0014
        Public ReadOnly Property GpsDestLat() As String

            Get
                ' Same degree formatting as GPSLatitude, applied to GPS id 0x14.
                Return GetPropertyGPSRational(&H14)
            End Get

        End Property


        Public ReadOnly Property GpsDestLong() As String

            Get
                Return GetPropertyGPSRational(&H16)
            End Get

        End Property

        ''' <summary>MaxAperture</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property MaxAperture() As Double
            Get
                Return GetPropertyRational(37381).ToDouble
            End Get
        End Property


        Public ReadOnly Property GPSSpeed() As Double
            '    0x000d
            Get
                Return GetPropertyRational(13).ToDouble

            End Get
        End Property

        Public ReadOnly Property HalftonLPI() As Integer
            '    0x500a
            Get
                ' Goes through Rational.ToInteger, so 150.5 rounds to 150 (ties to even) and a
                ' zero denominator throws.
                Return GetPropertyRational(&H500A).ToInteger


            End Get
        End Property


        Public ReadOnly Property GPSTrack() As Double
            '   0x000f
            Get
                Return GetPropertyRational(15).ToDouble

            End Get
        End Property


        '    0x0211
        Public ReadOnly Property YCbCrCoefficients() As String

            Get
                Return GetPropertyMRational(529)

            End Get
        End Property


        Public ReadOnly Property GPSImgDir() As Double
            '   0x0011
            Get

                ' Read as an unsigned rational; a missing tag gives 0.
                Return GetPropertyRational(17).ToDouble

            End Get
        End Property


        Public ReadOnly Property GpsGpsDop() As Double
            Get
                '    0x000b
                Return GetPropertyRational(11).ToDouble

            End Get

        End Property

        Public ReadOnly Property REFBlackWhite() As String

            Get
                '   0x0214
                Return GetPropertyMRational(532)

            End Get

        End Property

        ''' <summary>ThumbnailREFBlackWhite</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ThumbnailREFBlackWhite() As String
            Get
                ' Joins every rational in the tag with separator text; an item holding a single
                ' rational returns Nothing.
                Return GetPropertyMRational(&H503A)
            End Get

        End Property


        Public ReadOnly Property FlashEnergy() As Double
            '    0xa20b
            Get
                Return GetPropertyRational(41483).ToDouble

            End Get
        End Property


        Public ReadOnly Property ExposureIndex() As Integer
            '    0xa215
            Get
                ' Rounded to a whole number through ToInteger.
                Return GetPropertyRational(41493).ToInteger

            End Get
        End Property


        Public ReadOnly Property XPosition() As Double
            '   0x011e
            Get
                ' Position read as an unsigned rational; a missing tag gives 0.
                Return GetPropertyRational(286).ToDouble

            End Get
        End Property


        Public ReadOnly Property HalftoneDegree() As Double
            '  0x500c
            Get
                Return GetPropertyRational(20492).ToDouble

            End Get
        End Property


        Public ReadOnly Property FocalXRes() As Double

            Get
                Return GetPropertyRational(41486).ToDouble

            End Get
        End Property


        Public ReadOnly Property FocalYRes() As Double
            '    0xa20f
            Get
                Return GetPropertyRational(41487).ToDouble

            End Get
        End Property

        Public ReadOnly Property YPosition() As Double
            '    0x011f
            Get
                Return GetPropertyRational(287).ToDouble
            End Get
        End Property


        ''' <summary>
        ''' Returns the first byte of the ICC profile item, or 0 when the tag is missing; the length
        ''' of the item is not consulted.
        ''' </summary>
        Public ReadOnly Property ICCProfileLength() As Byte
            Get
                '    0x8773
                Return GetPropertyByte(&H8773, Nothing)

            End Get
        End Property


        '    0x501b
        Public ReadOnly Property ThumbnailData() As Byte
            Get
                ' Returns only the first byte of the thumbnail data item.
                Return GetPropertyByte(&H501B, Nothing)


            End Get

        End Property


        ''' <summary>
        ''' Returns only the first byte of the crop flags item, or 0 when it is missing.
        ''' </summary>
        Public ReadOnly Property PrintFlagsCrop() As Byte
            Get
                '    0x5007
                Return GetPropertyByte(&H5007, Nothing)

            End Get

        End Property

        ''' <summary>GpsAltitudeRef</summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property GpsAltitudeRef() As String
            Get
                ' The first byte is turned into decimal text and the f.hx.dxc() string is
                ' appended, so a missing tag reads as "0" plus that text.
                Return GetPropertyByte(5, Nothing) & f.hx.dxc()
            End Get
        End Property


        Public ReadOnly Property CompBPP() As String

            Get
                ' The quotient is followed by the text from f.hx.dxb().
                Return GetPropertyRational(&H9102).ToDouble & f.hx.dxb()
            End Get
        End Property


        Public ReadOnly Property GpsDestBear() As Double

            Get
                Return GetPropertyRational(&H18).ToDouble
            End Get
        End Property


        Public ReadOnly Property GpsDestDist() As Double

            Get
                Return GetPropertyRational(&H1A).ToDouble
            End Get
        End Property


        Public Property ExposureBias() As Double

            Get
                ' Read as a signed rational, so negative bias values survive; a missing tag gives
                ' 0 over 1, which is 0.
                Return GetPropertySRational(&H9204).ToDouble()
            End Get


            Set(ByVal Value As Double)

                ' Boxed as Object; SetPropertySRational picks the decimal path or the integer path
                ' from its runtime type.
                SetPropertySRational(TagNames.ExposureBias, Value, ImageTypes.SignedRational, FileInfo.FullName)

            End Set
        End Property


        Public ReadOnly Property ShutterSpeed() As Double

            Get
                ' Signed rational; errors in GetPropertySRational propagate to the caller rather
                ' than being logged.
                Return GetPropertySRational(&H9201).ToDouble()

            End Get

        End Property


        Public Property Brightness() As Double

            Get
                Return GetPropertySRational(&H9203).ToDouble()

            End Get
            Set(ByVal Value As Double)
                ' Written as a signed rational through the same type-dependent path as
                ' ExposureBias.
                SetPropertySRational(TagNames.Brightness, Value, ImageTypes.SignedRational, FileInfo.FullName)
            End Set
        End Property

        Public ReadOnly Property DateTimeLastModified() As DateTime

            Get
                Dim DateTimeMod As DateTime
                Try

                    ' Same format string and parsing as DateTimeOriginal, applied to tag 0x132.
                    DateTimeMod = DateTime.ParseExact(GetPropertyString(&H132), f.hx.dxa(), Nothing)

                Catch ex As Exception
                    ' MinValue marks a missing or unparsable modification date.
                    DateTimeMod = DateTime.MinValue
                End Try
                Return DateTimeMod

            End Get

        End Property


        Public ReadOnly Property FileInfo() As System.IO.FileInfo
            Get
                ' Rebuilt from _filePath on every access. Every setter takes its save path from
                ' here.
                Return New System.IO.FileInfo(_filePath)
            End Get
        End Property


        ''' <summary>
        ''' Returns DefaultValue for a missing tag. On a lookup error it logs and falls off the end,
        ''' returning 0; Access_Uint16 logs its own errors for short data.
        ''' </summary>
        Public Function GetPropertyUInt16(ByVal Pid As Integer, Optional ByVal DefaultValue As UInt16 = 0) As UInt16
            Try
                ' Callers passing Nothing as DefaultValue get 0, because Nothing converts to zero
                ' for UInt16.
                If IsPropertyDefined(Pid) Then
                    Return Access_Uint16(_ImageBitmap.GetPropertyItem(Pid).Value)
                Else
                    Return DefaultValue
                End If

            Catch ex As Exception
                ' The exception is logged with an empty GUID and not rethrown.
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, f.hx.dvx(), f.hx.dwy(), f.hx.dwz() & ex.Message)

            End Try
        End Function

        ''' <summary>
        ''' Returns the item's Value array directly; callers that index it must cope with the
        ''' one-byte placeholder used for missing tags.
        ''' </summary>
        Public Function GetPropertyBytes(ByVal Pid As Integer) As Byte()
            Try
                ' A one-element array holding 0, so a missing tag has Length 1, not 0.
                Dim DefaultByte As Byte() = New Byte(0) {}
                If IsPropertyDefined(Pid) Then
                    Return _ImageBitmap.GetPropertyItem(Pid).Value
                Else
                    Return DefaultByte
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Reads the first byte only. An item with an empty Value throws inside the Try, is logged,
        ''' and returns 0.
        ''' </summary>
        Public Function GetPropertyByte(ByVal Pid As Integer, Optional ByVal DefaultValue As Byte = 0) As Byte
            Try
                If IsPropertyDefined(Pid) Then
                    ' Any further bytes in multi-byte items are ignored.
                    Return _ImageBitmap.GetPropertyItem(Pid).Value(0) 'Only for Byte value 
                Else
                    Return DefaultValue
                End If
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, f.hx.dvx(), f.hx.dww(), f.hx.dwx() & ex.Message)

            End Try
        End Function

        ''' <summary>
        ''' Returns DefaultValue for a missing tag, and 0 after a logged lookup error; short items
        ''' are handled by Access_Uint32.
        ''' </summary>
        Public Function GetPropertyUInt32(ByVal Pid As Integer, Optional ByVal DefaultValue As UInt32 = 0) As UInteger
            Try
                'To check the input
                If IsPropertyDefined(Pid) Then
                    Return Access_Uint32(_ImageBitmap.GetPropertyItem(Pid).Value)
                Else
                    Return DefaultValue
                End If
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, f.hx.dvx(), f.hx.dwu(), f.hx.dwv() & ex.Message)

            End Try
        End Function

        ''' <summary>GetPropertyInt32</summary>
        ''' <param name="Pid"></param>
        ''' <param name="DefaultValue"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetPropertyInt32(ByVal Pid As Integer, Optional ByVal DefaultValue As Int32 = 0) As Integer
            ' Signed counterpart of GetPropertyUInt32, with the same missing-tag and error
            ' handling.
            Try
                'To check the input
                If IsPropertyDefined(Pid) Then
                    Return Access_Int32(_ImageBitmap.GetPropertyItem(Pid).Value)
                Else
                    Return DefaultValue
                End If
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, f.hx.dvx(), f.hx.dws(), f.hx.dwt() & ex.Message)

            End Try
        End Function

        '''<summary>GetPropertyInteger</summary>
        ''' <param name="Pid"></param>
        ''' <param name="DefaultValue"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetPropertyInteger(ByVal Pid As Integer, Optional ByVal DefaultValue As Integer = 0) As Integer
            ' Returns the first byte widened to Integer, so the result is between 0 and 255: bytes
            ' 03 00 00 00 give 3.
            Try
                'To check the input
                If IsPropertyDefined(Pid) Then
                    ' An empty Value makes this index fail; the error is logged, and the function
                    ' returns 0.
                    Return _ImageBitmap.GetPropertyItem(Pid).Value(0)
                Else
                    Return DefaultValue
                End If
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, f.hx.dvx(), f.hx.dwr(), f.hx.dwq() & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Reads the first two bytes with BitConverter; on a little-endian machine, 06 00 gives 6.
        ''' </summary>
        Private Function Access_Uint16(ByVal Data As Byte()) As UInt16 ' Converts the byte array to unsigned 16-bit integer (2 bytes).
            Dim Line1 As UInt16

            Try
                ' The ArgumentException is caught just below, so short data is logged and not
                ' passed on.
                If Data.Length < 2 Then
                    Throw New ArgumentException(f.hx.dwn(), f.hx.dwi())
                End If
                Line1 = BitConverter.ToUInt16(Data, 0)

            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, f.hx.dvx(), f.hx.dwp(), f.hx.dwq() & ex.Message)
            End Try


            ' Still 0 when the data was too short or the conversion failed.
            Return Line1
        End Function

        'Short form data has two bytes or fewer
        ''' <summary>CheckSmallItem</summary>
        ''' <param name="Pid"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function CheckSmallItem(ByVal Pid As Integer) As Boolean
            ' True when the item has two bytes or fewer; the width-choosing getters then read a
            ' UInt16 instead of a UInt32.
            Try
                If IsPropertyDefined(Pid) Then
                    ' An item exactly two bytes long counts as small; three or more bytes select
                    ' the 32-bit read.
                    If _ImageBitmap.GetPropertyItem(Pid).Value.Length <= 2 Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, f.hx.dvx(), f.hx.dwm(), ex.Message)

            End Try
        End Function

        ''' <summary>Access_Uint32</summary>
        ''' <param name="Data"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Access_Uint32(ByVal Data As Byte()) As UInt32 'converts the byte array to unsigned 32 bit integer.
            ' Reads the first four bytes with BitConverter; on a little-endian machine, 00 10 00
            ' 00 gives 4096.
            Dim result As UInt32
            Try
                ' Items shorter than four bytes are logged and read as 0, rather than reaching the
                ' caller as an error.
                If Data.Length < 4 Then
                    Throw New ArgumentException(f.hx.dwh(), f.hx.dwi())
                End If
                result = BitConverter.ToUInt32(Data, 0)
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, f.hx.dvx(), f.hx.dwk(), ex.Message)

            End Try
            Return result
        End Function

        ''' <summary>Access_Int32</summary>
        ''' <param name="Data"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Access_Int32(ByVal Data As Byte()) As Int32 'converts the byte array to signed 32 bit integer.

            ' Signed read of the first four bytes; short data is logged and read as 0.
            Dim Line1 As Int32
            Try
                If Data.Length < 4 Then
                    Throw New ArgumentException(f.hx.dwh(), f.hx.dwi())
                End If
                Line1 = BitConverter.ToInt32(Data, 0)
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, f.hx.dvx(), f.hx.dwj(), ex.Message)
            End Try
            Return Line1
        End Function

#Region "SetProperty"
        ''' <summary>SetPropertyString</summary>
        ''' <param name="PropertyName"></param>
        ''' <param name="Data"></param>
        ''' <param name="Type"></param>
        ''' <param name="FileName"></param>
        ''' <remarks></remarks>
        Public Sub SetPropertyString(ByVal PropertyName As TagNames, ByVal Data As String, ByVal Type As ImageTypes, ByVal FileName As String)
            ' Writes the text as ASCII bytes under the given id and type, then saves the whole
            ' bitmap to FileName.
            Try
                ' PropertyItem has no public constructor, so an existing item is reused as a
                ' template. An image with no property items makes this index throw, and the error
                ' is rethrown as a plain Exception.
                Dim Item As PropertyItem = _ImageBitmap.PropertyItems(0)
                Dim Encoder As New System.Text.ASCIIEncoding
                ' A Data of Nothing makes GetBytes throw ArgumentNullException, which is wrapped.
                ' No terminating zero byte is added, so "abc" is stored as three bytes.
                Dim _Value As Byte() = Encoder.GetBytes(Data)
                Item.Id = PropertyName
                Item.Value = _Value
                Item.Type = Type
                ' Len must equal the byte count, or the stored item would disagree with its own
                ' value.
                Item.Len = _Value.Length
                ' SetPropertyItem replaces an existing item with the same id, or adds a new one,
                ' in the in-memory bitmap.
                _ImageBitmap.SetPropertyItem(Item)
                ' Each call rewrites the whole file, so setting several properties saves the file
                ' once per property.
                _ImageBitmap.Save(FileName)
            Catch ex As Exception

                ' The save error loses its original type, so callers cannot tell a missing
                ' template item from a failed save.
                Throw New Exception(ex.Message)

            End Try
        End Sub

        ''' <summary>SetPropertyInt16</summary>
        ''' <param name="PropertyName"></param>
        ''' <param name="Data"></param>
        ''' <param name="Type"></param>
        ''' <param name="FileName"></param>
        ''' <remarks></remarks>
        Public Sub SetPropertyInt16(ByVal PropertyName As TagNames, ByVal Data As UInt16, ByVal Type As ImageTypes, ByVal FileName As String)
            ' Stores the value as two bytes, low byte first: 300 (0x012C) becomes 2C 01.
            Try
                'It is short form data 
                Dim _Value As Byte() = New Byte(1) {}
                ' Masking keeps the low eight bits before the narrowing to Byte.
                _Value(0) = CByte(Data And &HFF)
                ' Masking and then shifting right by 8 moves the high byte into range, so 0x012C
                ' gives 0x01.
                _Value(1) = CByte((Data And &HFF00) >> 8)
                ' The field is reused as scratch, as in the other setters; the template comes from
                ' the first existing property item.
                _PropertyItem = _ImageBitmap.PropertyItems(0)
                _PropertyItem.Id = PropertyName
                _PropertyItem.Value = _Value
                _PropertyItem.Type = Type
                _PropertyItem.Len = _Value.Length
                _ImageBitmap.SetPropertyItem(_PropertyItem)
                _ImageBitmap.Save(FileName)

            Catch ex As Exception

                Throw New Exception(ex.Message)

            End Try

        End Sub

        ''' <summary>SetPropertyBytes</summary>
        ''' <param name="PropertyName"></param>
        ''' <param name="Data"></param>
        ''' <param name="Type"></param>
        ''' <param name="FileName"></param>
        ''' <remarks></remarks>
        Public Sub SetPropertyBytes(ByVal PropertyName As TagNames, ByVal Data As Byte(), ByVal Type As ImageTypes, ByVal FileName As String)
            ' Stores Data unchanged under the given id and type; Len comes from the array's
            ' length.
            Try
                _PropertyItem = _ImageBitmap.PropertyItems(0)
                _PropertyItem.Id = PropertyName
                ' A Data of Nothing passes this assignment but fails on Data.Length below; the
                ' error is wrapped.
                _PropertyItem.Value = Data
                _PropertyItem.Type = Type
                _PropertyItem.Len = Data.Length
                _ImageBitmap.SetPropertyItem(_PropertyItem)
                _ImageBitmap.Save(FileName)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Sub

        ''' <summary>SetPropertyInt32</summary>
        ''' <param name="PropertyName"></param>
        ''' <param name="Data"></param>
        ''' <param name="Type"></param>
        ''' <param name="FileName"></param>
        ''' <remarks></remarks>
        Public Sub SetPropertyInt32(ByVal PropertyName As TagNames, ByVal Data As UInt32, ByVal Type As ImageTypes, ByVal FileName As String)
            ' Splits the value into four bytes, low byte first: 0x12345678 becomes 78 56 34 12.
            Try
                Dim _Value As Byte() = New Byte(3) {}
                ' Each pass stores the low byte and then shifts Data right by eight bits, so the
                ' loop consumes the value one byte at a time.
                For i As UInt32 = 0 To 3
                    _Value(CInt(i)) = CByte(Data And &HFF)
                    Data = Data >> 8
                Next
                ' The first existing property item again serves as the template for the new tag.
                _PropertyItem = _ImageBitmap.PropertyItems(0)

                _PropertyItem.Id = PropertyName
                _PropertyItem.Value = _Value
                _PropertyItem.Type = Type
                _PropertyItem.Len = _Value.Length
                _ImageBitmap.SetPropertyItem(_PropertyItem)
                _ImageBitmap.Save(FileName)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Sub

        ''' <summary>SetPropertyRational</summary>
        ''' <param name="PropertyName"></param>
        ''' <param name="Data"></param>
        ''' <param name="Type"></param>
        ''' <param name="FileName"></param>
        ''' <remarks></remarks>
        Public Sub SetPropertyRational(ByVal PropertyName As TagNames, ByVal Data As Object, ByVal Type As ImageTypes, ByVal FileName As String) 'Rational data is setted 

            ' Stores one rational, choosing between a tenths encoding and a whole-number encoding
            ' according to IsDecimal.
            Try

                ' The template item is taken before the branch, so both encodings fill the same
                ' shared field.
                _PropertyItem = _ImageBitmap.PropertyItems(0)
                ' IsDecimal checks the runtime type name of the boxed value; only that decides
                ' which encoder runs.
                If IsDecimal(Data) Then

                    SetDecimaltoByte(PropertyName, Data, _PropertyItem, Type)
                    _ImageBitmap.SetPropertyItem(_PropertyItem)
                    _ImageBitmap.Save(FileName)
                Else
                    ' On this path the Object is converted to UInt32 at the call: 72.4 becomes 72,
                    ' stored as 72 over 1, and a negative value throws OverflowException.
                    SetUintToByte(PropertyName, Data, _PropertyItem, Type)
                    _ImageBitmap.SetPropertyItem(_PropertyItem)
                    _ImageBitmap.Save(FileName)
                End If

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

        End Sub

        ''' <summary>SetPropertySRational</summary>
        ''' <param name="propertyName"></param>
        ''' <param name="data"></param>
        ''' <param name="type"></param>
        ''' <param name="FileName"></param>
        ''' <remarks></remarks>
        Public Sub SetPropertySRational(ByVal propertyName As TagNames, ByVal data As Object, ByVal type As ImageTypes, ByVal FileName As String) 'Rational data is setting here
            ' Signed variant: a decimal value is stored in tenths through SetSignedDecimalToByte;
            ' any other value goes through SetIntToByte as a whole number over 1.
            Try

                If IsDecimal(data) Then
                    ' Here a local variable holds the template instead of the shared _PropertyItem
                    ' field; both refer to an item taken from the bitmap.
                    Dim newPropertyItem As PropertyItem = _ImageBitmap.PropertyItems(0)
                    SetSignedDecimalToByte(propertyName, data, newPropertyItem, type)
                    _ImageBitmap.SetPropertyItem(newPropertyItem)
                    _ImageBitmap.Save(FileName)

                Else
                    _PropertyItem = _ImageBitmap.PropertyItems(0)
                    ' Data is converted to UInteger at this call, before SetIntToByte runs.
                    SetIntToByte(propertyName, data, _PropertyItem, type)
                    _ImageBitmap.SetPropertyItem(_PropertyItem)
                    _ImageBitmap.Save(FileName)

                End If
            Catch ex As Exception

                Throw New Exception(ex.Message)

            End Try
        End Sub


#Region "SupportingFunctionsToSet"
        ''' <summary>SetDecimaltoByte</summary>
        ''' <param name="PropertyName"></param>
        ''' <param name="Data"></param>
        ''' <param name="prop"></param>
        ''' <param name="type"></param>
        ''' <remarks></remarks>
        Private Sub SetDecimaltoByte(ByVal PropertyName As TagNames, ByVal Data As Decimal, ByVal prop As PropertyItem, ByVal type As ImageTypes)
            ' Encodes Data in tenths: the numerator is Data times 10 rounded to a whole number,
            ' and the denominator is 10. So 2.54 becomes 25 over 10, which reads back as 2.5.
            Try
                Dim _Value As Byte() = New Byte(7) {}
                ' CUInt rounds with ties to even, so 0.05 times 10, which is 0.5, gives 0, and a
                ' negative Data throws OverflowException, which is rethrown.
                Dim one As UInt32 = CUInt(Decimal.Multiply(Data, 10))
                Dim two As UInt32 = 10
                Dim bytes1 As Byte() = BitConverter.GetBytes(one)
                Dim bytes2 As Byte() = BitConverter.GetBytes(two)
                Array.Copy(bytes1, 0, _Value, 0, 4)
                Array.Copy(bytes2, 0, _Value, 4, 4)
                ' PropertyItem is a reference type, so setting its fields here changes the item
                ' the caller then attaches and saves.
                prop.Id = PropertyName
                prop.Value = _Value
                prop.Type = CType(type, ImageTypes)
                prop.Len = _Value.Length
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Sub

        ''' <summary>SetSignedDecimalToByte</summary>
        ''' <param name="PropertyName"></param>
        ''' <param name="Data"></param>
        ''' <param name="Prop"></param>
        ''' <param name="Type"></param>
        ''' <remarks></remarks>
        Private Sub SetSignedDecimalToByte(ByVal PropertyName As TagNames, ByVal Data As Decimal, ByVal Prop As PropertyItem, ByVal Type As ImageTypes)
            ' Signed tenths encoding: -0.33 becomes -3.3, then -3, stored as -3 over 10, which
            ' reads back as -0.3.
            Try
                Dim _Value As Byte() = New Byte(8 - 1) {}

                ' CInt rounds with ties to even; values whose tenths exceed the Int32 range throw
                ' OverflowException.
                Dim one As Integer = CInt(Decimal.Multiply(Data, 10))
                Dim two As Integer = 10


                Dim bytes1 As Byte() = BitConverter.GetBytes(one)
                Dim bytes2 As Byte() = BitConverter.GetBytes(two)
                Array.Copy(bytes1, 0, _Value, 0, 4)
                Array.Copy(bytes2, 0, _Value, 4, 4)


                Prop.Id = PropertyName
                Prop.Value = _Value
                Prop.Type = CType(Type, ImageTypes)
                Prop.Len = _Value.Length
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

        End Sub


        ''' <summary>
        ''' Stores data over a denominator of 1. Any fractional part was already dropped when the
        ''' caller's value was converted to UInt32.
        ''' </summary>
        Private Sub SetUintToByte(ByVal propertyName As TagNames, ByVal data As UInt32, ByVal prop As PropertyItem, ByVal type As ImageTypes)
            Try

                Dim tempVal As Byte() = New Byte(7) {}

                ' Numerator bytes come first and denominator bytes second, matching the order
                ' Access_Rational reads.
                Dim one As UInt32 = data
                ' A denominator of 1 makes the stored quotient equal the whole-number value.
                Dim temp As UInt32 = 1
                Dim bytes1 As Byte() = BitConverter.GetBytes(one)
                Dim bytes2 As Byte() = BitConverter.GetBytes(temp)
                Array.Copy(bytes1, 0, tempVal, 0, 4)
                Array.Copy(bytes2, 0, tempVal, 4, 4)


                prop.Id = CInt(propertyName)
                prop.Value = tempVal
                prop.Type = CType(type, ImageTypes)
                prop.Len = tempVal.Length
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Sub

        ''' <summary>SetIntToByte</summary>
        ''' <param name="propertyName"></param>
        ''' <param name="data"></param>
        ''' <param name="prop"></param>
        ''' <param name="type"></param>
        ''' <remarks></remarks>
        Private Sub SetIntToByte(ByVal propertyName As TagNames, ByVal data As UInteger, ByVal prop As PropertyItem, ByVal type As ImageTypes)
            ' Writes data over 1 as a signed rational. Because data arrives as UInteger, the
            ' caller's value has already been converted to an unsigned number.
            Try

                Dim tempVal As Byte() = New Byte(7) {}

                ' Values above Int32.MaxValue overflow here. Together with the unsigned conversion
                ' at the call, only whole numbers from 0 to Int32.MaxValue get through; other
                ' values throw, and the error is wrapped.
                Dim one As Integer = CInt(data)
                Dim two As Integer = 1
                Dim bytes1 As Byte() = BitConverter.GetBytes(one)
                Dim bytes2 As Byte() = BitConverter.GetBytes(two)
                Array.Copy(bytes1, 0, tempVal, 0, 4)
                Array.Copy(bytes2, 0, tempVal, 4, 4)


                prop.Id = CInt(propertyName)
                prop.Value = tempVal
                prop.Type = CType(type, ImageTypes)
                prop.Len = tempVal.Length
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Sub

#End Region 'Supporting functions to set the rational integer properties


#Region "Delete"

        ''' <summary>RemoveProperty</summary>
        ''' <param name="propertyName"></param>
        ''' <param name="fileName"></param>
        ''' <remarks></remarks>
        Public Sub RemoveProperty(ByVal propertyName As TagNames, ByVal fileName As String)
            ' Deletes the tag from the bitmap in memory and then saves to the given file.
            Try
                ' GDI+ throws ArgumentException when the image does not contain the id; it is
                ' rethrown as a plain Exception.
                _ImageBitmap.RemovePropertyItem(propertyName)
                _ImageBitmap.Save(fileName)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

        End Sub

#End Region 'Delete

#End Region 'SetProperty

#Region "Instance Member Methods"
        ''' <summary>Sets the colour of the pixels in the given area.</summary>
        ''' <remarks></remarks>
        Public Sub SetPixel(ByVal width As UInt32, ByVal height As UInt32, ByVal color As Color, ByVal fileName As String)
            ' Paints every pixel in the rectangle from (0,0) to width by height with one colour,
            ' then saves.
            Try
                ' A width or height of 0 makes its loop run zero times, but the file is still
                ' saved. Coordinates beyond the bitmap make SetPixel throw, and the error is
                ' wrapped.
                For CurrentWidth As Integer = 0 To width - 1
                    For CurrentHeight As Integer = 0 To height - 1
                        _ImageBitmap.SetPixel(CurrentWidth, CurrentHeight, color)

                    Next
                Next
                ' The changed pixels also stay in the in-memory bitmap for later calls.
                _ImageBitmap.Save(fileName)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

        End Sub

        ''' <summary>SetResolution</summary>
        ''' <param name="propertyName"></param>
        ''' <param name="xDpi"></param>
        ''' <param name="yDpi"></param>
        ''' <remarks></remarks>
        Public Sub SetResolution(ByVal propertyName As TagNames, ByVal xDpi As Single, ByVal yDpi As Single)
            ' If the image already carries the given resolution tag, both resolution tags are
            ' rewritten as rationals; otherwise the bitmap's own DPI is set and the file is saved.
            Try
                ' Whichever tag the caller named, both ResolutionX and ResolutionY are written on
                ' this path, which means two full saves.
                If IsPropertyDefined(propertyName) Then
                    SetPropertyRational(TagNames.ResolutionX, xDpi, ImageTypes.UnsignedRational, FileInfo.FullName)
                    SetPropertyRational(TagNames.ResolutionY, yDpi, ImageTypes.UnsignedRational, FileInfo.FullName)
                Else
                    ' Changes the resolution stored on the bitmap object itself rather than
                    ' editing a tag item directly.
                    _ImageBitmap.SetResolution(xDpi, yDpi)
                    _ImageBitmap.Save(FileInfo.FullName)
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

        End Sub

        Public Sub RotateFlip(ByVal rotateFlipType As System.Drawing.RotateFlipType, ByVal fileName As String)
            Try
                ' Rotates the in-memory bitmap too, so later Width, Height and pixel reads see the
                ' rotated image.
                _ImageBitmap.RotateFlip(rotateFlipType)
                _ImageBitmap.Save(fileName)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Sub

        ''' <summary>SetSize</summary>
        ''' <param name="width"></param>
        ''' <param name="height"></param>
        ''' <remarks></remarks>
        Public Sub SetSize(ByVal width As Integer, ByVal height As Integer)
            Try
                ' Makes a scaled copy at the requested size and saves it to the handler's own
                ' path; _ImageBitmap keeps its original size.
                Using copy As New Bitmap(_ImageBitmap, width, height)
                    copy.Save(FileInfo.FullName)
                End Using
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

        End Sub

        Public Sub Setbitdepth(ByVal width As Integer, ByVal height As Integer, ByVal pixelFormat As System.Drawing.Imaging.PixelFormat)
            Try
                ' The new bitmap takes the requested format, and each source pixel is copied
                ' across by coordinate. If width or height is smaller than the source, SetPixel
                ' goes out of range and the copy fails.
                Dim copy As New Bitmap(width, height, pixelFormat)
                ' The loops run over the source dimensions, not the width and height parameters.
                For CurrentWidth As Integer = 0 To _ImageBitmap.Width - 1
                    For CurrentHeight As Integer = 0 To _ImageBitmap.Height - 1
                        Dim color As Color = _ImageBitmap.GetPixel(CurrentWidth, CurrentHeight)
                        copy.SetPixel(CurrentWidth, CurrentHeight, color)
                    Next
                Next
                copy.Save(FileInfo.FullName)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Sub

        ''' <summary>getting thumbnail of an image</summary>
        ''' <param name="saveLoc"></param>
        ''' <remarks></remarks>
        Public Sub GetThumbnail(ByVal saveLoc As String)
            Try
                ' GetThumbnailImage requires an abort callback; BeforeTimeOut never asks it to
                ' stop.
                Dim cb As New Image.GetThumbnailImageAbort(AddressOf BeforeTimeOut)
                Dim original As Bitmap = _ImageBitmap
                ' Replaces the handler's bitmap with a 40 by 40 thumbnail, so every later read,
                ' setter and save works on the thumbnail.
                _ImageBitmap = _ImageBitmap.GetThumbnailImage(40, 40, cb, IntPtr.Zero)
                ' The original is disposed only after the thumbnail exists, which also releases
                ' the source file.
                original.Dispose()
                _ImageBitmap.Save(saveLoc)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Sub
        ''' <summary>
        ''' Returning False tells GetThumbnailImage not to abort.
        ''' </summary>
        Private Function BeforeTimeOut() As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Reports whether the boxed value's runtime type name matches either of two names supplied
        ''' by f.hx. A Data of Nothing fails on GetType, and the error is wrapped.
        ''' </summary>
        Private Function IsDecimal(ByVal Data As Object) As Boolean
            Try
                Dim DataType As Type = Data.GetType()
                ' Or evaluates both comparisons, which is harmless here because neither has side
                ' effects.
                If DataType.Name = f.hx.dvv() Or DataType.Name = f.hx.dvw() Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

        End Function

#End Region 'Instance Member Methods

#Region "Disposer"
        ''' <summary>Dispose</summary>
        ''' <remarks></remarks>
        Public Sub Dispose() Implements System.IDisposable.Dispose

            ' Releases the bitmap and the file it holds. After this, any member that touches
            ' _ImageBitmap fails, and when loading failed in the constructor this call itself
            ' throws NullReferenceException.
            _ImageBitmap.Dispose()
        End Sub

#End Region 'Disposer
    End Class

End Namespace
