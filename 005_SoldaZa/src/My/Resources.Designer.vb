Namespace My.Resources

    ''' <summary>
    ''' Strongly typed access to the strings of My\Resources.resx.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCode(),
     Global.System.Runtime.CompilerServices.CompilerGenerated(),
     Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources

        Private _resourceMan As Global.System.Resources.ResourceManager

        Private _resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(_resourceMan, Nothing) Then
                    _resourceMan = New Global.System.Resources.ResourceManager("SoldaZa.Resources", GetType(Resources).Assembly)
                End If
                Return _resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return _resourceCulture
            End Get
            Set(value As Global.System.Globalization.CultureInfo)
                _resourceCulture = value
            End Set
        End Property

        ''' <summary>XML list of option keys with their audit exclusion flag.</summary>
        Friend ReadOnly Property OptionKeyAuditExclusions() As String
            Get
                Return ResourceManager.GetString("OptionKeyAuditExclusions", _resourceCulture)
            End Get
        End Property

        ''' <summary>Layout of the Liens sub-report of the WY title certificate.</summary>
        Friend ReadOnly Property UpdatedTitleLien() As String
            Get
                Return ResourceManager.GetString("UpdatedTitleLien", _resourceCulture)
            End Get
        End Property

        ''' <summary>Layout of the WY 8 1/2 x 11 title certificate.</summary>
        Friend ReadOnly Property UpdatedWyomingTitle() As String
            Get
                Return ResourceManager.GetString("UpdatedWyomingTitle", _resourceCulture)
            End Get
        End Property

    End Module

End Namespace
