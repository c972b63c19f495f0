Option Explicit On
Option Strict On

Namespace CALNEVIO.GLASS.Library

    ''' <summary>
    ''' Provides a class to hold stratifier codes and descriptions.
    ''' </summary>
    ''' <remarks></remarks>
    Class StratifierCodes

        ''' <summary>
        ''' Defines a convenience constant for various stratifier fields' "UNKNOWN" codes.
        ''' </summary>
        ''' <remarks></remarks>
        Public Shared ReadOnly Property UNKNOWN As String = "UNK"

        ''' <summary>
        ''' Origin codes and their descriptions. The descriptions are computed once, when the class
        ''' is first used, so they keep the translation in effect at that moment.
        ''' </summary>
        Public Class Origin

            ''' <summary>
            ''' Defines a convenience constant for the "HOSPITAL" origin code.
            ''' </summary>
            ''' <remarks></remarks>
            Public Shared ReadOnly Property Hospital As String = "HO"

            ''' <summary>
            ''' Defines a convenience constant for the "HOSPITAL" origin description.
            ''' </summary>
            ''' <remarks></remarks>
            Public Shared ReadOnly Property HospitalDesc As String = ivDictTranslate("Hospital")

            ''' <summary>
            ''' Defines a convenience constant for the "COMMUNITY" origin code.
            ''' </summary>
            ''' <remarks></remarks>
            Public Shared ReadOnly Property Community As String = "CO"

            ''' <summary>
            ''' Defines a convenience constant for the "COMMUNITY" origin description.
            ''' </summary>
            ''' <remarks></remarks>
            Public Shared ReadOnly Property CommunityDesc As String = ivDictTranslate("Community")

        End Class

        ''' <summary>
        ''' These strings are the age group codes themselves: lower bound, "&lt;", upper bound, with
        ''' bounds from 1 to 84 padded to two digits ("01&lt;04", not "1&lt;4"). The first and last
        ''' groups carry only one bound. Changing the padding or the symbol changes the code value.
        ''' </summary>
        Public Class AgeGroup

            ''' <summary>
            ''' Defines a convenience constant for the "<1 YEAR" age group code.
            ''' </summary>
            ''' <remarks></remarks>
            Public Shared ReadOnly Property LessThanOne As String = "<1"

            ''' <summary>
            ''' Defines a convenience constant for the "1<4 YEARS" age group code.
            ''' </summary>
            ''' <remarks></remarks>
            Public Shared ReadOnly Property _01_04 As String = "01<04"

            ''' <summary>
            ''' Defines a convenience constant for the "5<14 YEARS" age group code.
            ''' </summary>
            ''' <remarks></remarks>
            Public Shared ReadOnly Property _05_14 As String = "05<14"

            ''' <summary>
            ''' Defines a convenience constant for the "15<24 YEARS" age group code.
            ''' </summary>
            ''' <remarks></remarks>
            Public Shared ReadOnly Property _15_24 As String = "15<24"

            ''' <summary>
            ''' Defines a convenience constant for the "25<34 YEARS" age group code.
            ''' </summary>
            ''' <remarks></remarks>
            Public Shared ReadOnly Property _25_34 As String = "25<34"

            ''' <summary>
            ''' Defines a convenience constant for the "35<44 YEARS" age group code.
            ''' </summary>
            ''' <remarks></remarks>
            Public Shared ReadOnly Property _35_44 As String = "35<44"

            ''' <summary>
            ''' Defines a convenience constant for the "45<54 YEARS" age group code.
            ''' </summary>
            ''' <remarks></remarks>
            Public Shared ReadOnly Property _45_54 As String = "45<54"

            ''' <summary>
            ''' Defines a convenience constant for the "55<64 YEARS" age group code.
            ''' </summary>
            ''' <remarks></remarks>
            Public Shared ReadOnly Property _55_64 As String = "55<64"

            ''' <summary>
            ''' Defines a convenience constant for the "65<74 YEARS" age group code.
            ''' </summary>
            ''' <remarks></remarks>
            Public Shared ReadOnly Property _65_74 As String = "65<74"

            ''' <summary>
            ''' Defines a convenience constant for the "75<84 YEARS" age group code.
            ''' </summary>
            ''' <remarks></remarks>
            Public Shared ReadOnly Property _75_84 As String = "75<84"

            ''' <summary>
            ''' Defines a convenience constant for the "85 AND OLDER" age group code.
            ''' </summary>
            ''' <remarks></remarks>
            Public Shared ReadOnly Property EightyFiveAndOlder As String = "85<"

        End Class

        ''' <summary>
        ''' Sex codes. There is no unknown code in this class; the shared StratifierCodes.UNKNOWN
        ''' value "UNK" on the outer class serves that role.
        ''' </summary>
        Public Class Sex

            Public Shared ReadOnly Property Male As String = "M"
            Public Shared ReadOnly Property Female As String = "F"
            Public Shared ReadOnly Property Other As String = "O"

        End Class

    End Class

    ''' <summary>
    ''' Pathogen codes. Unlike the classes above, these are computed getters rather than initialized
    ''' auto-properties, but each returns the same fixed string on every call.
    ''' </summary>
    Class Pathogens

        ''' <summary>
        ''' Defines convenience constants for the pathogen codes.
        ''' </summary>
        ''' <remarks></remarks>
        Public Shared ReadOnly Property STAAUR As String
            Get
                Return "STAAUR"
            End Get
        End Property

        Public Shared ReadOnly Property ESCCOL As String
            Get
                Return "ESCCOL"
            End Get
        End Property

        Public Shared ReadOnly Property KLEPNE As String
            Get
                Return "KLEPNE"
            End Get
        End Property

        Public Shared ReadOnly Property STRPNE As String
            Get
                Return "STRPNE"
            End Get
        End Property

        Public Shared ReadOnly Property ACISPP As String
            Get
                Return "ACISPP"
            End Get
        End Property

        Public Shared ReadOnly Property SALSPP As String
            Get
                Return "SALSPP"
            End Get
        End Property

        Public Shared ReadOnly Property SHISPP As String
            Get
                Return "SHISPP"
            End Get
        End Property

        Public Shared ReadOnly Property NEIGON As String
            Get
                Return "NEIGON"
            End Get
        End Property

        ''' <summary>
        ''' The property is named OTHER but the code it returns is "OTHSPP". Search for the code
        ''' value, not the name, when matching text.
        ''' </summary>
        Public Shared ReadOnly Property OTHER As String
            Get
                Return "OTHSPP"
            End Get
        End Property

        Public Shared ReadOnly Property TOTAL As String
            Get
                Return "TOTAL"
            End Get
        End Property

        Public Shared ReadOnly Property NEGATIVE As String
            Get
                Return "NEGATIVE"
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Specimen type codes. Each code equals its property name.
    ''' </summary>
    Class SpecimenTypes

        ''' <summary>
        ''' Defines a convenience constant for the blood specimen type code.
        ''' </summary>
        ''' <remarks></remarks>
        Public Shared ReadOnly Property BLOOD As String = "BLOOD"

        ''' <summary>
        ''' Defines a convenience constant for the urine specimen type code.
        ''' </summary>
        ''' <remarks></remarks>
        Public Shared ReadOnly Property URINE As String = "URINE"

        ''' <summary>
        ''' Defines a convenience constant for the stool specimen type code.
        ''' </summary>
        ''' <remarks></remarks>
        Public Shared ReadOnly Property STOOL As String = "STOOL"

        ''' <summary>
        ''' Defines a convenience constant for the genital specimen type code.
        ''' </summary>
        ''' <remarks></remarks>
        Public Shared ReadOnly Property GENITAL As String = "GENITAL"

    End Class

End Namespace
