' Wraps a compiled pixel shader as a WPF effect with a sampled input brush and two double
' parameters, brightness and contrast. One shader object is shared by every instance and gets its
' source only once. Each parameter's registration callback copies changes into a shader constant
' register. The constructor pushes the current values so the shader matches the properties from
' the start.
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Windows.Media.Effects
Public Class BrightContrastEffect
    Inherits ShaderEffect

    ''' <summary>
    ''' Shared across instances, so the resource is assigned once and reused.
    ''' </summary>
    Private Shared m_Shader As PixelShader = New PixelShader()

    Public Sub New()
        If m_Shader.UriSource Is Nothing Then
            m_Shader.UriSource = New Uri("pack://application:,,,/CustomPixelRender;component/bricon.ps")
        End If
        PixelShader = m_Shader
        ' Pushes values that were never set, such as the 0.0 defaults, into the shader.
        Me.UpdateShaderValue(BrightContrastEffect.InputProperty)
        Me.UpdateShaderValue(BrightContrastEffect.BrightnessProperty)
        Me.UpdateShaderValue(BrightContrastEffect.ContrastProperty)
    End Sub

    Public Shared ReadOnly InputProperty As DependencyProperty =
        ShaderEffect.RegisterPixelShaderSamplerProperty("Input", GetType(BrightContrastEffect), 0)


    Public Property Input() As Brush
        Get
            Return Me.GetValue(InputProperty)
        End Get
        Set(ByVal value As Brush)
            SetValue(InputProperty, value)
        End Set
    End Property

    Public Shared ReadOnly BrightnessProperty As DependencyProperty =
        DependencyProperty.Register("Brightness", GetType(Double), GetType(BrightContrastEffect),
            New UIPropertyMetadata(0.0, ShaderEffect.PixelShaderConstantCallback(0)))


    Public Property Brightness() As Double
        Get
            Return Me.GetValue(BrightnessProperty)
        End Get
        Set(ByVal value As Double)
            SetValue(BrightnessProperty, value)
        End Set
    End Property

    Public Shared ReadOnly ContrastProperty As DependencyProperty =
        DependencyProperty.Register("Contrast", GetType(Double), GetType(BrightContrastEffect),
            New UIPropertyMetadata(0.0, ShaderEffect.PixelShaderConstantCallback(1)))


    Public Property Contrast() As Double
        Get
            Return Me.GetValue(ContrastProperty)
        End Get
        Set(ByVal value As Double)
            SetValue(ContrastProperty, value)
        End Set
    End Property


End Class
