''' <summary>
''' What the whole add-in shares.
''' </summary>
Module modGlobals

    ''' <summary>
    ''' The host's application object, late-bound; the start class sets it before the editor runs.
    ''' </summary>
    Friend objGeoApp As Object

End Module
