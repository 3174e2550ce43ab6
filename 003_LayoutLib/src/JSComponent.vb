''' <summary>
''' Base for each piece of generated page script; subclasses set myType and override MakeJSCode.
''' </summary>
Public MustInherit Class JSComponent
    Public Enum jscType
        jsc_unknown = 0
        jsc_variable = 1
        jsc_function = 2
        jsc_timer = 3            ' setInteval/setTimeout
        jsc_init_code = 4        ' generic initialization code
        jsc_unload_code = 5      ' generic unload code
        jsc_xml_request_chain = 6  ' a chained group of xml requests (expressed as a function)
        jsc_dynamic_data = 7
        jsc_eof_handler = 8
    End Enum

    ''' <summary>
    ''' Each subclass sets this in its constructor; it stays jsc_unknown only for a subclass that
    ''' never assigns it.
    ''' </summary>
    Protected myType As jscType = JSComponent.jscType.jsc_unknown

    Public ReadOnly Property ComponentType() As JSComponent.jscType
        Get
            Return myType
        End Get
    End Property

    ''' <summary>
    ''' The default emits no code, as an empty string rather than Nothing.
    ''' </summary>
    Public Overridable Function MakeJSCode() As String
        Return ""
    End Function 'MakeJSCode


End Class 'JSComponent
