' Declares internal enumerations for a sort field and a message sensitivity level, whose members
' take default values counting up from zero in declaration order.
Namespace SytaZo.MAPI

#Region "WIN32 API ENUMS'S"
#Region "COMMON"
#Region "ENUMS"
    Friend Enum SortFields
        SORT_RECEIVED_TIME
        SORT_SUBJECT
    End Enum
    Friend Enum Sensitivity
        SENSITIVITY_NONE
        SENSITIVITY_PERSONAL
        SENSITIVITY_PRIVATE
        SENSITIVITY_COMPANY_CONFIDENTIAL
    End Enum

#End Region
#End Region

#Region "WIN32 API STRUCTURES"


#End Region
#End Region

End Namespace
