Module modError

    Enum ERR_CODE
        ''' <summary>
        ''' Zero means success under three names; failures are negative and grouped by tens:
        ''' general, arguments, files and paths, data, field definitions.
        ''' </summary>
        OK = 0
        NO_ERROR = OK
        SUCCESS = OK
        TIMEOUT = -1
        FAILURE = -2
        EXCEPTION = -3
        NO_ARGUMENTS = -10
        UNKNOWN_PARAMETER = -11
        INVALID_PARAMETER = -12
        MISSING_PARAMETER = -13
        DRIVE_NOT_FOUND = -20
        PATH_NOT_FOUND = -21
        FILE_NOT_FOUND = -22
        FAILED_TO_READ_FILE = -23
        WRONG_FILE_TYPE = -24
        WRONG_FILE_SIZE = -25
        FAILED_TO_WRITE_FILE = -26
        REDIRECTION_FAILED = -27
        CRC_FAILURE = -31
        INVALID_DATA = -32
        ERROR_IN_FIELD_DEFINITONS = -41
    End Enum

    Dim m_lastExceptionMessage As String

    Public Function getLastExceptionMessage() As String
        ' Returns the stored message as it is; it is Nothing until something assigns it.
        Return m_lastExceptionMessage
    End Function
End Module
