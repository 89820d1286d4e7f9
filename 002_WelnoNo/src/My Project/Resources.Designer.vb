Option Strict On
Option Explicit On

Namespace My.Resources
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager
        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("WelnoNo.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property D() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("D", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property H() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("H", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property S() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("S", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_3", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property brisanje() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("brisanje", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cijev() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cijev", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property crtaj() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("crtaj", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property down() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("down", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property flip_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flip_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property flip_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flip_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property flip_jig() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flip_jig", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property izmjeninivo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("izmjeninivo", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property izvjestaj() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("izvjestaj", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property izvjestaj1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("izvjestaj1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property kopiraj() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("kopiraj", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property kopiraj_na_dr_slojeve() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("kopiraj_na_dr_slojeve", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property linija() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("linija", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property micanje() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("micanje", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property novinivo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("novinivo", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property objekt() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("objekt", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property obrisinivo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("obrisinivo", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property odabir() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("odabir", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property odvod() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("odvod", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property postavke() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("postavke", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property postavke1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("postavke1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property potvrdi() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("potvrdi", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property refresh() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("refresh", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property reg() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("reg", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property shema() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("shema", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tekst_u() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tekst_u", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tekst_v() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tekst_v", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tocka_proracuna() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tocka_proracuna", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property up() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("up", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property vgrupa() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("vgrupa", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property vis() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("vis", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property zatvori() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("zatvori", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property zoom1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("zoom1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
