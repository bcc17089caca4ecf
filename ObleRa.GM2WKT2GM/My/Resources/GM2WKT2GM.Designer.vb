Option Strict On
Option Explicit On


Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class GM2WKT2GM

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("ObleRa.GM2WKT2GM", GetType(GM2WKT2GM).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The geometry type is not supported.
        '''</summary>
        Friend Shared ReadOnly Property errmsgNotSupportedGeometryType() As String
            Get
                Return ResourceManager.GetString("errmsgNotSupportedGeometryType", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The geometry type is unknown.
        '''</summary>
        Friend Shared ReadOnly Property errmsgUnknownGeometryType() As String
            Get
                Return ResourceManager.GetString("errmsgUnknownGeometryType", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The geometry text is not valid.
        '''</summary>
        Friend Shared ReadOnly Property errmsgNonvalidWKTSyntax() As String
            Get
                Return ResourceManager.GetString("errmsgNonvalidWKTSyntax", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
