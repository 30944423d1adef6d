Namespace Control
    ''' <summary>
    ''' Types of the report fields, as the OLE DB type numbers that the report databases give.
    ''' </summary>
    Public Enum ARKOLEDBFieldTypes As Short
        WEBSERVER_INT = 3
        WEBSERVER_LONG = 4
        WEBSERVER_INTEGER = 5
        WEBSERVER_DATETIME = 7
        WEBSERVER_BOOL = 11
        WEBSERVER_STRING = 200
        WEBSERVER_FILENAME = 201
        WEBSERVER_PATH = 202
        WEBSERVER_URI = 203
    End Enum
End Namespace
