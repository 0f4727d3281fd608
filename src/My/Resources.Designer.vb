Option Strict On
Option Explicit On

Namespace My.Resources

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("PXFLoader.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property PXFLoader() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("PXFLoader"), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property StateOn() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("StateOn"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property StateOff() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("StateOff"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DownLoad() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DownLoad"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property UpLoad() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("UpLoad"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property comm() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("comm"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property rmode() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("rmode"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Data() As String
            Get
                Return ResourceManager.GetString("Data")
            End Get
        End Property

        Friend ReadOnly Property Data_PXR() As String
            Get
                Return ResourceManager.GetString("Data_PXR")
            End Get
        End Property

        Friend ReadOnly Property PXR() As String
            Get
                Return ResourceManager.GetString("PXR")
            End Get
        End Property

        Friend ReadOnly Property PXR_PXR() As String
            Get
                Return ResourceManager.GetString("PXR_PXR")
            End Get
        End Property

        Friend ReadOnly Property PXG() As String
            Get
                Return ResourceManager.GetString("PXG")
            End Get
        End Property
    End Module
End Namespace
