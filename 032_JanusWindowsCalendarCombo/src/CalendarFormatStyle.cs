/*
 * Holds the colors, blend amounts, font overrides and gradient mode used to paint one kind of
 * calendar day, and turns them into cached GDI+ brushes and fonts. Unset values are kept as
 * sentinels: Color.Empty, TriState.Empty, -1 for blends and 1 for scale. The public getters then
 * fall back to defaults that ApplyVisualStyle computes from the predefined style, the visual style
 * and the owner held in calendar. Merge lays a second style's set values over a copy, and
 * CreateResolvedCopy fixes the effective blends as explicit values. Setters call Changed, which
 * invalidates the owning Calendar, while cached brushes and font live until DisposeResources
 * clears them.
 */
using System;
using System.ComponentModel;
using System.Drawing;

namespace Janus.Windows.CalendarCombo
{
    ///<summary>
    /// Styles used to display a day in the Calendar control.
    ///</summary>
    ///<remarks>
    /// Use CalendarFormatStyle property of Calendar class to change a style.
    ///</remarks>
    ///<seealso cref="Calendar"/>
    [TypeConverter("System.ComponentModel.ExpandableObjectConverter"), Localizable(true)]
    public partial class CalendarFormatStyle
    {
        /// <summary>
        /// Font size multiplier; 1 means unscaled, and the Scale setter keeps it within 0 to 2.
        /// </summary>
        private float scale = 1.0f;
        /// <summary>
        /// Owner of this style, read through Calendar or, when it is a ControlStyle, through
        /// OwnerControlStyle. When it is null, Changed repaints nothing and the effective blends
        /// fall back to 0.
        /// </summary>
        internal Janusu calendar;
        /// <summary>
        /// Copies source and stores its RealBlend and RealBlendGradient as explicit values, so the
        /// copy's Blend and BlendGradient report numbers already resolved against source's owner
        /// instead of the -1 fallback. For example, with Blend at -1 and an owning Calendar whose
        /// DefaultBlend is 0.3, the copy's Blend is 0.3.
        /// </summary>
        internal static CalendarFormatStyle CreateResolvedCopy(CalendarFormatStyle source)
        {
            CalendarFormatStyle copy = new CalendarFormatStyle(source);
            copy.realBlend = source.RealBlend;
            copy.realBlendGradient = source.RealBlendGradient;
            return copy;
        }

        /// <summary>
        /// Class constructor.
        /// </summary>
        public CalendarFormatStyle() : this(Janusa.Empty)
        {

        }

        ///<summary>
        /// Returns the <see cref="Calendar"/> object that owns this instance.
        ///</summary>
        [Browsable(false)]
        public Calendar Calendar
        {
            get
            {
                // Without an owner there is no Calendar to return.
                if (calendar != null)
                {
                    return calendar.a();
                }
                else
                {
                    return null;
                }
            }
        }

        /// <summary>
        /// Resets this instance to its default values.
        /// </summary>
        public void Reset()
        {
            // Each field goes back to the sentinel that means unset, matching the checks in
            // ShouldSerialize one for one. The fields are written directly, so Changed is not
            // raised and no repaint is requested.
            backColor = Color.Empty;
            font = null;
            fontBold = TriState.Empty;
            fontItalic = TriState.Empty;
            fontStrikeout = TriState.Empty;
            fontUnderline = TriState.Empty;
            // The default fore color depends on the predefined style, so a Highlighted style
            // resets to the highlight text color rather than to Color.Empty.
            foreColor = DefaultForeColor;
            scale = 1;
            realBlend = -1;
            realBlendGradient = -1;
            backColorGradient = Color.Empty;
            backgrodunGradientMode = BackgroundGradientMode.Empty;
            // Recomputes the fallback back color, gradient color and gradient mode for the default
            // visual style.
            this.ApplyVisualStyle(VisualStyle.Default);
        }
        
        /// <summary>
        /// Returns a value indicating whether this instance has changed from its default values.
        /// </summary>
        /// <returns>True if this instance should be serialized.</returns>
        public bool ShouldSerialize()
        {
            // Returns true as soon as any field differs from the value Reset gives it.
            if (this.backColor != Color.Empty)
                return true;
            if (font != null)
                return true;
            if (fontBold != TriState.Empty)
                return true;
            if (fontItalic != TriState.Empty)
                return true;
            if (fontStrikeout != TriState.Empty)
                return true;
            if (fontUnderline != TriState.Empty)
                return true;
            if (foreColor != DefaultForeColor)
                return true;
            if (scale != 1.0)
                return true;
            if (realBlend != -1)
                return true;
            if (realBlendGradient != -1)
                return true;
            if (backColorGradient != Color.Empty)
                return true;
            if (backgrodunGradientMode != BackgroundGradientMode.Empty)
                return true;
            return false;
        }

        internal bool IsPredefinedEmpty
        {
            get
            {
                // A predefined style owned by a Calendar always counts as non-empty, because its
                // defaults still paint; otherwise only the explicit fields decide.
                if(this.predefinedStyle != Janusa.Empty && this.calendar is Calendar)
                {
                    return false;
                }
                return IsEmpty;
            }
        }

        internal bool IsEmpty
        {
            get
            {
                // Unlike ShouldSerialize, the font and scale fields are not examined here, so a
                // style whose only change is its font or scale reports as empty.
                if (!this.backColor.IsEmpty)
                    return false;
                if (fontBold != TriState.Empty)
                    return false;
                if (fontItalic != TriState.Empty)
                    return false;
                if (fontStrikeout != TriState.Empty)
                    return false;
                if (fontUnderline != TriState.Empty)
                    return false;
                if (foreColor != DefaultForeColor)
                    return false;
                if (realBlend != -1)
                    return false;
                if (realBlendGradient != -1)
                    return false;
                if (!backColorGradient.IsEmpty)
                    return false;
                if (backgrodunGradientMode != BackgroundGradientMode.Empty)
                    return false;
                return true;
            }
        }

        internal float Scale
        {
            get 
            {
                return scale; 
            }
            set
            { 
                // Values outside 0 to 2 inclusive throw; 2.5 is rejected, while 0 and 2 are
                // accepted.
                if (value < 0 || value > 2)
                {
                    throw new ArgumentOutOfRangeException();
                }
                this.scale = value;

                // An existing font is rebuilt at the new scale: a 10-point font with scale 1.5
                // becomes a 15-point font of the same family.
                if (font != null)
                {
                    SetFont(this.font);
                }
            }
        }
        internal CalendarFormatStyle Merge(CalendarFormatStyle style)
        {
            // A null style, or one with no predefined style and no explicit values, changes
            // nothing, and this instance itself is returned rather than a copy.
            if(style == null || (style.predefinedStyle == Janusa.Empty && style.IsEmpty))
            {
                return this;
            }
            // The result starts as a copy of this style. Each value that style sets then overrides
            // it, and every value style leaves unset keeps this style's value.
            CalendarFormatStyle result = new CalendarFormatStyle(this);
            if(style.scale != 1.0f)
            {
                result.scale = style.scale;
            }
            // BackColor and BackColorGradient are read through their getters, so a default color
            // that ApplyVisualStyle computed for style also overrides, not only an explicit color.
            if(!style.BackColor.IsEmpty)
            {
                result.backColor = style.BackColor;
            }
            if(!style.ForeColor.IsEmpty)
            {
                result.foreColor = style.foreColor;
            }
            if(style.realBlend != -1)
            {
                result.realBlend = style.realBlend;
            }
            if(style.realBlendGradient != -1)
            {
                result.realBlendGradient = style.realBlendGradient;
            }
            if (style.BackColorGradient != Color.Empty)
            {
                result.backColorGradient = style.BackColorGradient;
            }
            if (style.BackgrodunGradientMode != BackgroundGradientMode.Empty)
            {
                result.backgrodunGradientMode = style.BackgrodunGradientMode;
            }
            // A whole font from style wins over this style's font and its tri-state flags. Only
            // when style has no font are its individual bold, italic, strikeout and underline
            // flags laid over the result.
            if (style.font != null)
            {
                result.font = style.font;
            }
            else
            {
                if (style.FontBold != TriState.Empty)
                {
                    result.fontBold = style.fontBold;
                }
                if (style.fontItalic != TriState.Empty)
                {
                    result.fontItalic = style.fontItalic;
                }
                if (style.fontStrikeout != TriState.Empty)
                {
                    result.fontStrikeout = style.fontStrikeout;
                }
                if (style.fontUnderline != TriState.Empty)
                {
                    result.fontUnderline = style.fontUnderline;
                }
                // When the result inherited a font, that font is rebuilt so the new flags take
                // effect; without a font the flags wait until GetFont creates one.
                if (result.font != null)
                {
                    result.ApplyFontStyle();
                }
            }
            return result;
        }
        #region Public properties

        /// <summary>
        /// Specifies the background color of the CalendarFormatStyle.
        /// </summary>
        [Description("The background color of this CalendarFormatStyle.")]
        public Color BackColor
        {
            get
            {
                // An unset color falls back to the default that ApplyVisualStyle chose for the
                // predefined style.
                return backColor.IsEmpty ? defaultBackColor : backColor;
            }
            set
            {
                // Only a real change invalidates the owner, so assigning the same color again
                // causes no repaint.
                if (value != backColor)
                {
                    backColor = value;
                    Changed();
                }
            }
        }

        /// <summary>
        /// Specifies the background color used in a linear gradient pathern.
        /// </summary>
        [Description("Specifies the background color used in a linear gradient pathern.")]
        public Color BackColorGradient
        {
            get
            {
                // Falls back to the default gradient end color from ApplyVisualStyle, which stays
                // Color.Empty for styles that have no gradient.
                return backColorGradient.IsEmpty ? defaultBackColorGradient : backColorGradient;
            }
            set
            {
                if (value != backColorGradient)
                {
                    backColorGradient = value;
                    Changed();
                }
            }
        }

        /// <summary>
        /// A method that is used by the Windows Forms designer to reset a property to its default value.
        /// </summary>
        public void ResetBackColorGradient() { BackColorGradient = Color.Empty; }

        /// <summary>
        /// A method that is used by VS serialization architecture to determine whether to serialize the BackColorGradient property.
        /// </summary>
        public bool ShouldSerializeBackColorGradient()
        {
            return !backColorGradient.IsEmpty;
        }

        /// <summary>
        /// Specifies if a linear gradient will be applied and its direction.
        /// </summary>
        [Description("Specifies if a linear gradient will be applied and its direction.")]
        public BackgroundGradientMode BackgrodunGradientMode
        {
            get
            {
                // Empty means unset and falls back to the default mode, for example Vertical for a
                // Header style under Office2003.
                return backgrodunGradientMode == BackgroundGradientMode.Empty ? defaultBackgroundGradientMode : backgrodunGradientMode; 
            }
            set
            {
                if (backgrodunGradientMode != value)
                {
                    backgrodunGradientMode = value;
                    Changed();
                }
            }
        }

        /// <summary>
        /// A method that is used by VS serialization architecture to determine whether to serialize the BackgrodunGradientMode property.
        /// </summary>
        public bool ShouldSerializeBackgrodunGradientMode()
        {
            return !(this.backgrodunGradientMode == BackgroundGradientMode.Empty);
        }

        /// <summary>
        /// A method that is used by the Windows Forms designer to reset a property to its default value.
        /// </summary>
        public void ResetBackgrodunGradientMode() { BackgrodunGradientMode = BackgroundGradientMode.Empty; }

        /// <summary>
        /// A method that is used by the Windows Forms designer to reset a property to its default value.
        /// </summary>
        public void ResetBackColor() { BackColor = Color.Empty; }

        /// <summary>
        /// A method that is used by VS serialization architecture to determine whether to serialize the BackColor property.
        /// </summary>
        public bool ShouldSerializeBackColor()
        {
            return !backColor.IsEmpty;
        }

        /// <summary>
        /// Specifies the foreground color of the CalendarFormatStyle.
        /// </summary>
        [Description("Specifies the foreground color of the CalendarFormatStyle.")]
        public Color ForeColor
        {
            get
            {
                // There is no fallback here: an unset fore color stays Color.Empty, and
                // GetForeBrush then uses the color its caller passes.
                return foreColor;
            }
            set
            {
                if (value != foreColor)
                {
                    foreColor = value;
                    Changed();
                }
            }
        }

        /// <summary>
        /// Resets the ForeColor property of this CalendarFormatStyle to its default value.
        /// </summary>
        public void ResetForeColor()
        {
            // The default depends on the predefined style, so resetting does not always give
            // Color.Empty.
            ForeColor = DefaultForeColor;
        }

        /// <summary>
        /// A method that is used by VS serialization architecture to determine whether to serialize the ForeColor property.
        /// </summary>
        public bool ShouldSerializeForeColor()
        {
            // Compares against the per-style default, so an unchanged Highlighted style is not
            // serialized even though its fore color is not empty.
            return !foreColor.Equals(DefaultForeColor);
        }

        /// <summary>
        /// Specifies a Font object that defines the attributes used in this CalendarFormatStyle.
        /// </summary>
        [DefaultValue(null)]
        internal Font Font
        {
            get
            {
                return font;
            }
            set
            {
                if (value != font)
                {
                    font = value;
                    Changed();
                }
            }
        }

        /// <summary>
        /// Keeps baseFont itself at scale 1. Otherwise it builds a new font from baseFont's family
        /// at the scaled size, so an 8-point font with scale 1.25 becomes 10 points.
        /// </summary>
        private void SetFont(Font baseFont)
        {
            if (scale == 1)
            {
                font = baseFont;
                return;
            }

            font = new Font(baseFont.FontFamily, baseFont.Size * scale);
        }

        /// <summary>
        /// Returns the cached font when one exists, so later calls ignore baseFont. With no
        /// tri-state overrides and scale 1, the caller's baseFont is returned as is and nothing is
        /// cached. In every other case a clone is cached and rebuilt by ApplyFontStyle, so an
        /// 8-point base at scale 1.5 yields a 12-point font.
        /// </summary>
        internal Font GetFont(Font baseFont)
        {
            if (this.font != null)
            {
                return this.font;
            }
            if (fontBold == TriState.Empty &&
                fontItalic == TriState.Empty &&
                fontStrikeout == TriState.Empty &&
                fontUnderline == TriState.Empty)
            {
                if (scale == 1)
                {
                    return baseFont;
                }
                // Cloning keeps the caller's font intact, because ApplyFontStyle disposes the font
                // it rebuilds.
                this.font = (Font) baseFont.Clone();
                ApplyFontStyle();
                return font;
            }
            font = (Font) baseFont.Clone();
            ApplyFontStyle();
            return font;
        }

        /// <summary>
        /// Rebuilds the cached font from its name, its point size and a combined style. For each
        /// tri-state flag, Empty keeps what the current font has, False clears that style and any
        /// other value sets it. For example, a bold font with fontItalic True and the other flags
        /// Empty becomes bold italic.
        /// </summary>
        internal void ApplyFontStyle()
        {
            if (font != null)
            {
                string fontName = font.Name;
                float fontSize = font.SizeInPoints;
                bool bold, italic, strikeout, underline;
                FontStyle fontStyle = FontStyle.Regular;
                if (fontBold == TriState.Empty)
                {
                    bold = font.Bold;
                }
                else if (fontBold == TriState.False)
                {
                    bold = false;
                }
                else
                {
                    bold = true;
                }
                if (fontItalic == TriState.Empty)
                {
                    italic = font.Italic;
                }
                else if (fontItalic == TriState.False)
                {
                    italic = false;
                }
                else
                {
                    italic = true;
                }
                if (fontStrikeout == TriState.Empty)
                {
                    strikeout = font.Strikeout;
                }
                else if (fontStrikeout == TriState.False)
                {
                    strikeout = false;
                }
                else
                {
                    strikeout = true;
                }
                if (fontUnderline == TriState.Empty)
                {
                    underline = font.Underline;
                }
                else if (fontUnderline == TriState.False)
                {
                    underline = false;
                }
                else
                {
                    underline = true;
                }
                if (bold)
                {
                    fontStyle |= FontStyle.Bold;
                }
                if (italic)
                {
                    fontStyle |= FontStyle.Italic;
                }
                if (strikeout)
                {
                    fontStyle |= FontStyle.Strikeout;
                }
                if (underline)
                {
                    fontStyle |= FontStyle.Underline;
                }
                // The scale multiplies the current font's point size, so a 10-point font at scale
                // 0.8 becomes 8 points.
                if (scale != 1.0)
                {
                    fontSize *= scale;
                }
                // The old font is disposed before it is replaced, so it must not be shared with
                // any other object still using it.
                font.Dispose();
                font = null;
                font = new Font(fontName, fontSize, fontStyle);
            }
        }

        /// <summary>
        /// Indicates whether the Font object used is bold.
        /// </summary>
        [DefaultValue(TriState.Empty), Description("Indicates whether the Font object used is bold.")]
        public TriState FontBold
        {
            get
            {
                return fontBold;
            }
        }

        /// <summary>
        /// Indicates whether the Font object used is italic.
        /// </summary>
        [DefaultValue(TriState.Empty), Description("Indicates whether the Font object used is italic.")]
        public TriState FontItalic
        {
            get
            {
                return fontItalic;
            }
        }
        private Brush CreateSolidBrush(Color color)
        {
            return new SolidBrush(color);
        }
        /// <summary>
        /// Picks the brush from the gradient mode. LinearGradientBrush takes its angle in degrees,
        /// clockwise from the x axis, so 0 runs left to right, 90 runs top to bottom, and 45 and
        /// 225 run along the diagonal in opposite directions. Solid and any other mode give a solid
        /// brush of startColor, and endColor is then ignored.
        /// </summary>
        private Brush CreateBackgroundBrush(Color startColor, Color endColor, Rectangle bounds, BackgroundGradientMode gradientMode)
        {
            switch (gradientMode)
            {
                case BackgroundGradientMode.Solid:
                    return new SolidBrush(startColor);
                case BackgroundGradientMode.Diagonal:
                    return new System.Drawing.Drawing2D.LinearGradientBrush(bounds, startColor, endColor, 45f);
                case BackgroundGradientMode.DiagonalBackward:
                    return new System.Drawing.Drawing2D.LinearGradientBrush(bounds, startColor, endColor, 225f);
                case BackgroundGradientMode.Horizontal:
                    return new System.Drawing.Drawing2D.LinearGradientBrush(bounds, startColor, endColor, 0f);
                case BackgroundGradientMode.Vertical:
                    return new System.Drawing.Drawing2D.LinearGradientBrush(bounds, startColor, endColor, 90f);
                default:
                    return new SolidBrush(startColor);
            }
        }

        /// <summary>
        /// Specifies whether the Font object used is underlined.
        /// </summary>
        [DefaultValue(TriState.Empty), Description("Specifies whether the Font object used is underlined.")]
        public TriState FontUnderline
        {
            get
            {
                return fontUnderline;
            }
        }

        /// <summary>
        /// Specifies whether the Font object used has a horizontal line through the font.
        /// </summary>
        [DefaultValue(TriState.Empty), Description("Specifies whether the Font object used has a horizontal line through the font.")]
        public TriState FontStrikeout
        {
            get
            { 
                return fontStrikeout; 
            }
        }
        #endregion

        #region All internal

        /// <summary>
        /// Repaints by invalidating the owning Calendar. Cached brushes and the font are left in
        /// place, so a brush already created keeps its old color until DisposeResources runs.
        /// </summary>
        private void Changed()
        {
            if (this.Calendar != null)
            {
                this.Calendar.Invalidate();
            }
            
        }

        /// <summary>
        /// Disposes and clears the cached brushes and font; setting each to null makes the next
        /// GetBackgroundBrush, GetForeBrush or GetFont build a fresh one.
        /// </summary>
        internal void DisposeResources()
        {
            if (backgroundBrush != null)
            {
                backgroundBrush.Dispose();
                backgroundBrush = null;
            }
            if (foreBrush != null)
            {
                foreBrush.Dispose();
                foreBrush = null;
            }
            if (font != null)
            {
                font.Dispose();
                font = null;
            }
        }

        /// <summary>
        /// A gradient is painted only for a directional mode; Empty and Solid both mean a single
        /// color.
        /// </summary>
        private bool UseGradient
        {
            get
            {
                return this.BackgrodunGradientMode != BackgroundGradientMode.Empty && this.BackgrodunGradientMode != BackgroundGradientMode.Solid;
            }
        }

        /// <summary>
        /// A solid brush is built once and reused, but a gradient brush depends on bounds and is
        /// rebuilt on every call. A brush returned by an earlier call must not be used after a
        /// later call, because it is disposed here.
        /// </summary>
        internal Brush GetBackgroundBrush(Rectangle bounds)
        {
            if (backgroundBrush == null || UseGradient)
            {
                // Dispose old brush.
                if (backgroundBrush != null)
                {
                    backgroundBrush.Dispose();
                    backgroundBrush = null;
                }
                // A gradient needs a rectangle with positive width and height; an empty rectangle
                // falls back to a solid brush.
                if (UseGradient && bounds.Width > 0 && bounds.Height > 0)
                {
                    // Each end of the gradient is mixed with BlendColor separately: BackColor by
                    // RealBlend and BackColorGradient by RealBlendGradient.
                    Color startColor = this.BlendColors(RealAlpha, BlendColor, BackColor, RealBlend);
                    Color endColor = this.BlendColors(RealAlpha, BlendColor, BackColorGradient, RealBlendGradient);
                    backgroundBrush = this.CreateBackgroundBrush(startColor, endColor, bounds, BackgrodunGradientMode);
                }
                else
                {
                    // A zero blend uses BackColor unchanged.
                    if (RealBlend != 0 && !BackColor.IsEmpty)
                    {
                        backgroundBrush = this.CreateSolidBrush(this.BlendColors(RealAlpha, BlendColor, BackColor, RealBlend));
                    }
                    else
                    {
                        backgroundBrush = this.CreateSolidBrush(this.BackColor);
                    }
                }
            }
            return backgroundBrush;
        }
        /// <summary>
        /// Mixes two colors linearly, with amount as the share of blendColor. With blendColor
        /// white, baseColor (0, 0, 128) and amount 0.25, red and green are 255 * 0.25 = 63.75 and
        /// blue is 63.75 + 96 = 159.75, truncated to (63, 63, 159). If either color is Color.Empty,
        /// the other is returned unchanged; only in the mixed case does alpha replace the original
        /// alpha.
        /// </summary>
        private Color BlendColors(int alpha, Color blendColor, Color baseColor, float amount)
        {
            if (blendColor == Color.Empty)
            {
                return baseColor;
            }
            if (baseColor == Color.Empty)
            {
                return blendColor;
            }
            int red = (int) ((float) blendColor.R * amount + (float) baseColor.R * (1f - amount));
            int green = (int) ((float) blendColor.G * amount + (float) baseColor.G * (1f - amount));
            int blue = (int) ((float) blendColor.B * amount + (float) baseColor.B * (1f - amount));
            return Color.FromArgb(alpha, red, green, blue);
        }
        /// <summary>
        /// Blended colors are always fully opaque.
        /// </summary>
        internal int RealAlpha
        {
            get
            {
                return 255;
            }
        }
        /// <summary>
        /// The brush is created on the first call and reused. defaultColor matters only then, and
        /// only when ForeColor is Color.Empty; later calls return the cached brush whatever color
        /// they pass.
        /// </summary>
        internal Brush GetForeBrush(Color defaultColor)
        {
            if (foreBrush == null)
            {
                if (ForeColor != Color.Empty)
                {
                    foreBrush = new SolidBrush(ForeColor);
                }
                else
                {
                    foreBrush = new SolidBrush(defaultColor);
                }
            }
            return foreBrush;
        }
        internal Janusa PredefinedStyle
        {
            get
            {
                return predefinedStyle;
            }
        }

        #endregion

        #region Internal use only
        /// <summary>
        /// Highlighted styles default to the system highlight text color and Inactive styles to
        /// gray text; every other predefined style has no default fore color.
        /// </summary>
        private Color DefaultForeColor
        {
            get
            {
                switch(this.predefinedStyle)
                {
                    case Janusa.Highlighted:
                        return SystemColors.HighlightText;
                    case Janusa.Inactive:
                        return SystemColors.GrayText;
                    default:
                        return Color.Empty;
                }
            }
        }

        internal Font font;

        /// <summary>
        /// Explicit values, where Color.Empty and TriState.Empty mean unset; the public getters
        /// substitute defaults for them.
        /// </summary>
        internal Color backColor = Color.Empty;
        internal Color backColorGradient = Color.Empty;
        internal BackgroundGradientMode backgrodunGradientMode = BackgroundGradientMode.Empty;
        internal Color foreColor;

        internal TriState fontBold = TriState.Empty;
        internal TriState fontItalic = TriState.Empty;
        internal TriState fontUnderline = TriState.Empty;
        internal TriState fontStrikeout = TriState.Empty;

        /// <summary>
        /// Cached brushes owned by this instance, created lazily and released by DisposeResources.
        /// </summary>
        internal Brush backgroundBrush, foreBrush;

        private Janusa predefinedStyle;

        /// <summary>
        /// Fallback values computed by ApplyVisualStyle and returned by the getters when the
        /// explicit field is unset.
        /// </summary>
        internal Color defaultBackColor;
        internal BackgroundGradientMode defaultBackgroundGradientMode;
        internal Color defaultBackColorGradient;

        /// <summary>
        /// -1 means not set; RealBlend and RealBlendGradient then derive a value from the owner.
        /// </summary>
        internal float realBlend = -1;
        internal float realBlendGradient = -1;

        /// <summary>
        /// Indicates the percentage of the BlendColor to blend with the BackColor.
        /// </summary>
        [Description("Indicates the percentage of the BlendColor to blend with the BackColor."), DefaultValue(-1.0f)]
        public float Blend
        {
            get
            {
                return realBlend;
            }
            set
            {
                // Accepts 0 to 1 inclusive, or exactly -1, which clears the value. For example,
                // 0.5 and -1 pass, while 1.2 and -0.5 throw.
                if (value < 0 || value > 1)
                {
                    if (value != -1)
                    {
                        throw new ArgumentOutOfRangeException();
                    }
                }
                if (value != realBlend)
                {
                    realBlend = value;
                    Changed();
                }
            }
        }

        /// <summary>
        /// Indicates the percentage of the BlendColor to blend with the BackColorGradient.
        /// </summary>
        [Description("Indicates the percentage of the BlendColor to blend with the BackColorGradient."), DefaultValue(-1.0f)]
        public float BlendGradient
        {
            get
            {
                return realBlendGradient;
            }
            set
            {
                if (value < 0 || value > 1)
                {
                    if (value != -1)
                    {
                        throw new ArgumentOutOfRangeException();
                    }
                }
                if (value != realBlendGradient)
                {
                    realBlendGradient = value;
                    Changed();
                }
            }
        }
        /// <summary>
        /// Effective blend amount. An explicit Blend is returned as is. At -1 the value comes from
        /// the owning Calendar's DefaultBlend or, for a ControlStyle owner with a flat,
        /// non-Office2003 look, from its hover blends according to the predefined style; otherwise
        /// it is 0.
        /// </summary>
        internal float RealBlend
        {
            get
            {
                if(this.Blend == -1)
                {
                    if(this.Calendar != null)
                    {
                        return this.Calendar.DefaultBlend;
                    }
                    if(calendar != null && calendar is ControlStyle)
                    {
                        ControlStyle ownerStyle = calendar as ControlStyle;
                        // Other predefined styles, Office2003 and non-flat looks all keep the 0
                        // below.
                        if(ownerStyle.VisualStyle != VisualStyle.Office2003 && ownerStyle.IsFlatAppearance)
                        {
                            switch(this.predefinedStyle)
                            {
                                case Janusa.Highlight:
                                    return ownerStyle.HoverBlend;
                                case Janusa.Selected:
                                case Janusa.Highlighted:
                                    return ownerStyle.HoverSelectedBlend;
                            }
                        }
                    }
                    return 0;
                }
                else
                {
                    return this.Blend;
                }
            }
        }
        internal float RealBlendGradient
        {
            get
            {
                // Uses the same -1 fallback as RealBlend, but only an owning Calendar supplies a
                // value; a ControlStyle owner gives 0.
                if(this.realBlendGradient == -1)
                {
                    if(this.Calendar !=null)
                    {
                        return this.Calendar.DefaultBlend;
                    }
                    return 0;
                }
                return this.realBlendGradient;
            }
        }
        /// <summary>
        /// Color mixed into backgrounds: the owning Calendar's blend color, else the owning
        /// ControlStyle's hover blend color, else the system window color.
        /// </summary>
        internal Color BlendColor
        {
            get
            {
                if(this.Calendar != null)
                {
                    return this.Calendar.BlendColor;
                }
                if(this.OwnerControlStyle != null)
                {
                    return this.OwnerControlStyle.HoverBlendColor;
                }
                return SystemColors.Window;
            }
        }
        /// <summary>
        /// Returns BackColor mixed with BlendColor by RealBlend. If BackColor is empty and
        /// RealBlend is 0, the result stays empty; if BackColor is empty but a blend is set,
        /// BlendColors returns BlendColor itself.
        /// </summary>
        internal Color GetBlendedBackColor()
        {
            if(this.BackColor.IsEmpty && this.RealBlend == 0)
            {
                return BackColor;
            }
            Color blendedColor = this.BlendColors(this.RealAlpha,this.BlendColor,BackColor,this.RealBlend);
            return blendedColor;
        }

        /// <summary>
        /// The owner when it is a ControlStyle, otherwise null.
        /// </summary>
        private ControlStyle OwnerControlStyle
        {
            get
            {
                if (calendar != null && calendar is ControlStyle)
                {
                    return calendar as ControlStyle;
                }
                return null;
            }
        }
        /// <summary>
        /// Recomputes the fallback colors and gradient mode for this predefined style. All three
        /// defaults are cleared first, so a style that matches no case, such as Inactive, ends with
        /// no default back color, no gradient color and mode Empty.
        /// </summary>
        internal void ApplyVisualStyle(VisualStyle visualStyle)
        {
            defaultBackColor = Color.Empty;
            defaultBackColorGradient = Color.Empty;
            defaultBackgroundGradientMode =  BackgroundGradientMode.Empty;
            // Office2003 gives Header, DayTitle, Highlight, Highlighted and Selected their own
            // colors and returns early; any other predefined style falls through to the common
            // rules below.
            if (visualStyle == VisualStyle.Office2003)
            {
                switch (this.predefinedStyle)
                {
                    case Janusa.Header:
                    case Janusa.DayTitle:
                        this.defaultBackColor = Janusm.a(SystemColors.Control, SystemColors.Window, 0.25f);
                        this.defaultBackColorGradient = SystemColors.Control;
                        this.defaultBackgroundGradientMode = BackgroundGradientMode.Vertical;
                        return;
                    case Janusa.Highlight:
                        Color baseColor = Janusm.a(SystemColors.Control, SystemColors.Highlight, 0.1f);
                        Color lightColor = Janusm.a(baseColor, SystemColors.Window, .33f);
                        // Luminance is the mean of the three channels scaled to 0..1; for example,
                        // (230, 230, 230) gives about 0.90.
                        float luminance = (lightColor.R + lightColor.G + lightColor.B) / 3.0f / 255.0f;
                        const float minLum = 0.85f;
                        // A color at or above 0.85 is first remixed with Color.Black before the
                        // window color is mixed in. Luminance 0.9 gives darkening 0.45, so 1 -
                        // 0.45 = 0.55 is passed along with Color.Black.
                        if (luminance >= minLum)
                        {
                            float darkening = luminance - 0.45f;
                            this.defaultBackColor = Janusm.a(Janusm.a(baseColor, Color.Black, 1 - darkening), SystemColors.Window, .33f);
                        }
                        else
                        {
                            this.defaultBackColor = lightColor;
                        }
                        this.defaultBackgroundGradientMode = BackgroundGradientMode.Solid;
                        return;
                    case Janusa.Highlighted:
                    case Janusa.Selected:
                        this.defaultBackColor = Janusm.a(SystemColors.Highlight, SystemColors.Window, 0.5f);
                        this.defaultBackgroundGradientMode = BackgroundGradientMode.Solid;
                        return;
                }
            }
            switch (this.predefinedStyle)
            {
                case Janusa.Header:
                case Janusa.DayTitle:
                    // Under other visual styles a ControlStyle owner supplies the header color;
                    // otherwise the system control color is used, with no gradient.
                    if (this.OwnerControlStyle != null)
                    {
                        this.defaultBackColor = this.OwnerControlStyle.ControlColor;
                    }
                    else
                    {
                        this.defaultBackColor = SystemColors.Control;
                    }
                    return ;
                // Highlighted, Selected and Highlight get the same default here, painted solid:
                // the owner's hover base color, or the system highlight color without a
                // ControlStyle owner.
                case Janusa.Highlighted:
                case Janusa.Selected:
                    if (this.OwnerControlStyle != null)
                    {
                        this.defaultBackColor = this.OwnerControlStyle.HoverBaseColor;
                    }
                    else
                    {
                        this.defaultBackColor = SystemColors.Highlight;
                    }
                    this.defaultBackgroundGradientMode = BackgroundGradientMode.Solid;
                    return ;
                case Janusa.Highlight:
                    if (this.OwnerControlStyle != null)
                    {
                        this.defaultBackColor = this.OwnerControlStyle.HoverBaseColor;
                    }
                    else
                    {
                        this.defaultBackColor = SystemColors.Highlight;
                    }
                    this.defaultBackgroundGradientMode = BackgroundGradientMode.Solid;
                    return ;
                case Janusa.Inactive:
                    break;
            }
        }
        #endregion
    }
}
