Public Class SentinelKeysLicense

    Public Const LICENSEID As UInteger = 12660
    Public Const DEVELOPERID As Long = -1454227234

    ' Sentinel Protection feature IDs

    Public Const SP_BETA_NUM_RUNS_COUNTER As UInteger = 8
    Public Const SP_BETA_CUTOFF_DATE_STRING As UInteger = 9
    Public Const SP_NETWORK_LIMIT_INTEGER As UInteger = 10
    Public Const SP_SEATS_INTEGER As UInteger = 24
    Public Const SP_PRODUCT_ID_INTEGER As UInteger = 12
    Public Const SP_PRODUCT_MODE_INTEGER As UInteger = 7
    Public Const SP_CLIENTS_INTEGER As UInteger = 26
    Public Const SP_CHALLENGE_AES As UInteger = 35
    Public Const SP_KEY_VERSION_INTEGER As UInteger = 36

    ''' <summary>
    ''' VB array bounds are upper indices, so the key array below holds exactly SP_SOFTWARE_KEY_LEN
    ''' (112) bytes.
    ''' </summary>
    Public Const SP_SOFTWARE_KEY_LEN As Integer = 112

    ' Placeholder: the vendor software key (SP_SOFTWARE_KEY_LEN bytes) is supplied at build time.
    Public SOFTWARE_KEY() As Byte = New Byte(SP_SOFTWARE_KEY_LEN - 1) {}

    ''' <summary>
    ''' The challenge and response tables are both sized from these constants: 500 rows of 4 bytes,
    ''' 2000 bytes each. Changing either constant resizes both tables.
    ''' </summary>
    Public Const SP_NUM_OF_QR As Integer = 500
    Public Const SP_LEN_OF_QR As Integer = 4

    ' Placeholder: the challenge table (SP_NUM_OF_QR rows of SP_LEN_OF_QR bytes) is supplied at build time.
    Public QUERY_SP_CHALLENGE_AES_SP_SIMPLE_QUERY(,) As Byte = New Byte(SP_NUM_OF_QR - 1, SP_LEN_OF_QR - 1) {}

    ' Placeholder: the response table (SP_NUM_OF_QR rows of SP_LEN_OF_QR bytes) is supplied at build time.
    Public RESPONSE_SP_CHALLENGE_AES_SP_SIMPLE_QUERY(,) As Byte = New Byte(SP_NUM_OF_QR - 1, SP_LEN_OF_QR - 1) {}

End Class
