/*
 * Holds the background settings of a calendar element and turns them into GDI+ brushes and display
 * colors. These settings are a base color, an optional second color with a linear gradient
 * direction, and blend amounts. Sentinel values mean unset: Color.Empty,
 * BackgroundGradientMode.Empty and -1 for blends. RealBlend, RealBlendGradient and BlendColor then
 * fall back to the owning Calendar, or to fixed values when there is none. MergeStyle and
 * MergeFormat return a copy in which each property set on the other side wins. GetBrush mixes
 * colors toward BlendColor and caches solid brushes, and public setters that change a value ask
 * the Calendar to repaint.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace Janus.Windows.CalendarCombo
{
    [TypeConverter(typeof(ExpandableObjectConverter)), Localizable(true)]
    public partial class CalendarBackgroundStyle
    {
        /// <summary>
        /// Source of the Calendar property; when null, the blends and BlendColor use their fixed
        /// fallbacks and setters repaint nothing.
        /// </summary>
        internal Janusu owner;
        private Color backColor;
        private Color backColorGradient;
        private BackgroundGradientMode gradientMode;
        /// <summary>
        /// Brush built by GetBrush; a solid one is reused across calls, a gradient one is replaced
        /// on every call, and DisposeBrush releases it.
        /// </summary>
        private Brush cachedBrush;
        /// <summary>
        /// Selects DefaultBackColor, and when not Janusa.g it keeps IsPredefinedEmpty false for a
        /// style whose owner is a Calendar.
        /// </summary>
        private Janusa predefinedStyle;
        /// <summary>
        /// Copies source, then replaces the copy's blend and blendGradient with what RealBlend and
        /// RealBlendGradient resolve now, so an inherited -1 becomes an explicit number, for
        /// example 0 when source has no Calendar.
        /// </summary>
        internal static CalendarBackgroundStyle CloneWithRealBlend(CalendarBackgroundStyle source)
        {
            CalendarBackgroundStyle calendarBackgroundStyle = new CalendarBackgroundStyle(source);
            calendarBackgroundStyle.blend = source.RealBlend;
            calendarBackgroundStyle.blendGradient = source.RealBlendGradient;
            return calendarBackgroundStyle;
        }
        /// <summary>
        /// Parameterless instances use Janusa.g, for which DefaultBackColor is Color.Empty.
        /// </summary>
        public CalendarBackgroundStyle() : this(Janusa.g)
        {
        }
        /// <summary>
        /// Kept within 0 to 1 by the Scale setter; 1 counts as unset in ShouldSerialize and both
        /// merges.
        /// </summary>
        private float scale;
        /// <summary>
        /// -1 means unset and resolves through RealBlend; otherwise 0 to 1, the share of BlendColor
        /// mixed into backColor.
        /// </summary>
        private float blend;
        private float blendGradient;
        /// <summary>
        /// Null whenever owner is null; every fallback in this class goes through this property.
        /// </summary>
        [Browsable(false)]
        public Calendar Calendar
        {
            get
            {
                bool flag = this.owner == null;
                Calendar result;
                if (flag)
                {
                    result = null;
                }
                else
                {
                    result = this.owner.a();
                }
                return result;
            }
        }
        /// <summary>
        /// Returns every field to its unset value and repaints; predefinedStyle is left alone, so
        /// backColor returns to the default for that style.
        /// </summary>
        public void Reset()
        {
            this.backColor = this.DefaultBackColor;
            this.scale = 1f;
            this.blend = -1f;
            this.blendGradient = -1f;
            this.backColorGradient = Color.Empty;
            this.gradientMode = BackgroundGradientMode.Empty;
            this.InvalidateCalendar();
        }
        /// <summary>
        /// Designer serialization check, true as soon as any field differs from what Reset would
        /// set.
        /// </summary>
        public bool ShouldSerialize()
        {
            bool result;
            if (this.backColor != this.DefaultBackColor)
            {
                result = true;
                return result;
            }
            if (this.scale != 1f)
            {
                result = true;
                return result;
            }
            if (this.blend != -1f)
            {
                result = true;
                return result;
            }
            if (this.blendGradient != -1f)
            {
                result = true;
                return result;
            }
            if (this.backColorGradient != Color.Empty)
            {
                result = true;
                return result;
            }
            if (this.gradientMode != BackgroundGradientMode.Empty)
            {
                result = true;
                return result;
            }
            result = false;
            return result;
        }
        /// <summary>
        /// A style owned directly by a Calendar with a predefined style other than Janusa.g is
        /// never treated as empty, even with all fields unset; otherwise this matches IsEmpty.
        /// </summary>
        internal bool IsPredefinedEmpty
        {
            get
            {
                bool result;
                if (this.predefinedStyle != Janusa.g && (object)this.owner is Calendar)
                {
                    result = false;
                }
                else
                {
                    result = this.IsEmpty;
                }
                return result;
            }
        }
        /// <summary>
        /// True when every field except scale is at its unset value, so a changed scale alone still
        /// leaves the style empty here while ShouldSerialize reports it.
        /// </summary>
        internal bool IsEmpty
        {
            get
            {
                bool result;
                if (this.backColor != this.DefaultBackColor)
                {
                    result = false;
                }
                else
                {
                    if (this.blend != -1f)
                    {
                        result = false;
                    }
                    else
                    {
                        if (this.backColorGradient != Color.Empty)
                        {
                            result = false;
                        }
                        else
                        {
                            if (this.gradientMode != BackgroundGradientMode.Empty)
                            {
                                result = false;
                            }
                            else
                            {
                                if (this.blendGradient != -1f)
                                {
                                    result = false;
                                }
                                else
                                {
                                    result = true;
                                }
                            }
                        }
                    }
                }
                return result;
            }
        }
        /// <summary>
        /// Accepts 0 through 1 inclusive and throws otherwise; unlike the public setters it neither
        /// compares with the old value nor repaints.
        /// </summary>
        internal float Scale
        {
            get
            {
                return this.scale;
            }
            set
            {
                bool flag = (double)value < 0.0 || (double)value > 1.0;
                if (flag)
                {
                    throw new ArgumentOutOfRangeException();
                }
                this.scale = value;
            }
        }
        /// <summary>
        /// Returns this itself when format is null or is an unset Janusa.g format; otherwise copies
        /// this and lets each property format has set override it. Example: a format setting only
        /// BackColor yields a copy with that color plus this style's blends and gradient. BackColor
        /// counts as set when not Color.Empty, not when it differs from a default.
        /// </summary>
        internal CalendarBackgroundStyle MergeFormat(CalendarFormatStyle format)
        {
            bool flag = format == null || (Janusa.g.Equals(format.PredefinedStyle) && format.IsEmpty);
            CalendarBackgroundStyle result;
            if (flag)
            {
                result = this;
            }
            else
            {
                CalendarBackgroundStyle calendarBackgroundStyle = new CalendarBackgroundStyle(this);
                bool flag2 = format.Scale != 1f;
                if (flag2)
                {
                    calendarBackgroundStyle.scale = format.Scale;
                }
                bool flag3 = !format.BackColor.IsEmpty;
                if (flag3)
                {
                    calendarBackgroundStyle.backColor = format.BackColor;
                }
                bool flag4 = format.Blend != -1f;
                if (flag4)
                {
                    calendarBackgroundStyle.blend = format.Blend;
                }
                bool flag5 = format.BlendGradient != -1f;
                if (flag5)
                {
                    calendarBackgroundStyle.blendGradient = format.BlendGradient;
                }
                bool flag6 = format.BackColorGradient != Color.Empty;
                if (flag6)
                {
                    calendarBackgroundStyle.backColorGradient = format.BackColorGradient;
                }
                bool flag7 = format.BackgrodunGradientMode != BackgroundGradientMode.Empty;
                if (flag7)
                {
                    calendarBackgroundStyle.gradientMode = format.BackgrodunGradientMode;
                }
                result = calendarBackgroundStyle;
            }
            return result;
        }
        /// <summary>
        /// Same layering as MergeFormat with another background style on top, reading its fields
        /// directly; the receiver is never modified, and when there is nothing to merge the
        /// receiver itself is returned rather than a fresh copy.
        /// </summary>
        internal CalendarBackgroundStyle MergeStyle(CalendarBackgroundStyle style)
        {
            bool flag = style == null || (Janusa.g.Equals(style.predefinedStyle) && style.IsEmpty);
            CalendarBackgroundStyle result;
            if (flag)
            {
                result = this;
            }
            else
            {
                CalendarBackgroundStyle calendarBackgroundStyle = new CalendarBackgroundStyle(this);
                bool flag2 = style.scale != 1f;
                if (flag2)
                {
                    calendarBackgroundStyle.scale = style.scale;
                }
                bool flag3 = !style.BackColor.IsEmpty;
                if (flag3)
                {
                    calendarBackgroundStyle.backColor = style.BackColor;
                }
                bool flag4 = style.blend != -1f;
                if (flag4)
                {
                    calendarBackgroundStyle.blend = style.blend;
                }
                bool flag5 = style.blendGradient != -1f;
                if (flag5)
                {
                    calendarBackgroundStyle.blendGradient = style.blendGradient;
                }
                bool flag6 = style.backColorGradient != Color.Empty;
                if (flag6)
                {
                    calendarBackgroundStyle.backColorGradient = style.backColorGradient;
                }
                bool flag7 = style.gradientMode != BackgroundGradientMode.Empty;
                if (flag7)
                {
                    calendarBackgroundStyle.gradientMode = style.gradientMode;
                }
                result = calendarBackgroundStyle;
            }
            return result;
        }
        /// <summary>
        /// Empty and Solid both draw a single color; the other modes choose the gradient angle in
        /// CreateGradientBrush.
        /// </summary>
        [DefaultValue(BackgroundGradientMode.Empty), Description("Specifies if a linear gradient will be applied and its direction.")]
        public BackgroundGradientMode BackgrodunGradientMode
        {
            get
            {
                return this.gradientMode;
            }
            set
            {
                // The setters compare first so that assigning the current value causes no repaint.
                bool flag = this.gradientMode != value;
                if (flag)
                {
                    this.gradientMode = value;
                    this.InvalidateCalendar();
                }
            }
        }
        [Description("The background color of this CalendarBackgroundStyle.")]
        public Color BackColor
        {
            get
            {
                return this.backColor;
            }
            set
            {
                bool flag = value != this.backColor;
                if (flag)
                {
                    this.backColor = value;
                    this.InvalidateCalendar();
                }
            }
        }
        /// <summary>
        /// Second gradient color; GetBrush ignores it unless the mode is a gradient one.
        /// </summary>
        [Description("Specifies the background color used in a linear gradient pathern.")]
        public Color BackColorGradient
        {
            get
            {
                return this.backColorGradient;
            }
            set
            {
                bool flag = value != this.backColorGradient;
                if (flag)
                {
                    this.backColorGradient = value;
                    this.InvalidateCalendar();
                }
            }
        }
        public void ResetBackColorGradient()
        {
            this.BackColorGradient = Color.Empty;
        }
        public bool ShouldSerializeBackColorGradient()
        {
            return !this.backColorGradient.IsEmpty;
        }
        /// <summary>
        /// Goes through the BackColor setter, so the Calendar repaints only if the color actually
        /// changes.
        /// </summary>
        public void ResetBackColor()
        {
            this.BackColor = this.DefaultBackColor;
        }
        /// <summary>
        /// Compares with DefaultBackColor, which depends on predefinedStyle, so the same color may
        /// serialize for one predefined style and not for another.
        /// </summary>
        public bool ShouldSerializeBackColor()
        {
            return !this.backColor.Equals(this.DefaultBackColor);
        }
        private Brush CreateSolidBrush(Color color)
        {
            return new SolidBrush(color);
        }
        /// <summary>
        /// Maps the mode to a LinearGradientBrush angle over bounds: Horizontal 0, Vertical 90,
        /// Diagonal 45 and DiagonalBackward 225 degrees; Solid and any other mode give a solid
        /// brush of startColor.
        /// </summary>
        private Brush CreateGradientBrush(Color startColor, Color endColor, Rectangle bounds, BackgroundGradientMode mode)
        {
            BackgroundGradientMode backgroundGradientMode = mode;
            Brush result;
            if (backgroundGradientMode != BackgroundGradientMode.Solid)
            {
                if (backgroundGradientMode != BackgroundGradientMode.Diagonal)
                {
                    if (backgroundGradientMode != BackgroundGradientMode.DiagonalBackward)
                    {
                        if (backgroundGradientMode == BackgroundGradientMode.Horizontal)
                        {
                            result = new LinearGradientBrush(bounds, startColor, endColor, 0f);
                            return result;
                        }
                        if (backgroundGradientMode == BackgroundGradientMode.Vertical)
                        {
                            result = new LinearGradientBrush(bounds, startColor, endColor, 90f);
                            return result;
                        }
                        result = new SolidBrush(startColor);
                        return result;
                    }
                    else
                    {
                        result = new LinearGradientBrush(bounds, startColor, endColor, 225f);
                        return result;
                    }
                }
                else
                {
                    result = new LinearGradientBrush(bounds, startColor, endColor, 45f);
                    return result;
                }
            }
            result = new SolidBrush(startColor);
            return result;
        }
        /// <summary>
        /// Does nothing while no Calendar is reachable through owner.
        /// </summary>
        private void InvalidateCalendar()
        {
            bool flag = this.Calendar != null;
            if (flag)
            {
                this.Calendar.Invalidate();
            }
        }
        /// <summary>
        /// Property changes reach a cached solid brush only after this runs, because GetBrush
        /// reuses that brush without rechecking colors, alpha or blends.
        /// </summary>
        internal void DisposeBrush()
        {
            bool flag = this.cachedBrush != null;
            if (flag)
            {
                this.cachedBrush.Dispose();
                this.cachedBrush = null;
            }
        }
        /// <summary>
        /// Empty and Solid are the only modes drawn without a gradient.
        /// </summary>
        private bool UseGradient
        {
            get
            {
                return this.gradientMode != BackgroundGradientMode.Empty && this.gradientMode != BackgroundGradientMode.Solid;
            }
        }
        /// <summary>
        /// Rebuilds when nothing is cached or a gradient is in use, because a gradient depends on
        /// bounds; a cached solid brush is returned again whatever bounds and alpha are. A gradient
        /// also needs positive width and height, else a solid brush is built. The brush stays owned
        /// by this style and is disposed here on the next rebuild or by DisposeBrush, so callers
        /// should not dispose it.
        /// </summary>
        internal Brush GetBrush(Rectangle bounds, int alpha)
        {
            bool flag = this.cachedBrush == null || this.UseGradient;
            if (flag)
            {
                bool flag2 = this.cachedBrush != null;
                if (flag2)
                {
                    this.cachedBrush.Dispose();
                    this.cachedBrush = null;
                }
                bool flag3 = this.UseGradient && bounds.Width > 0 && bounds.Height > 0;
                if (flag3)
                {
                    this.cachedBrush = this.CreateGradientBrush(this.BlendColors(alpha, this.BlendColor, this.backColor, this.RealBlend), this.BlendColors(alpha, this.BlendColor, this.backColorGradient, this.RealBlendGradient), bounds, this.gradientMode);
                }
                else
                {
                    // With a zero resolved blend, or an empty backColor, backColor is used as is,
                    // keeping its own alpha instead of the alpha argument.
                    bool flag4 = this.RealBlend != 0f && !this.backColor.IsEmpty;
                    if (flag4)
                    {
                        this.cachedBrush = this.CreateSolidBrush(this.BlendColors(alpha, this.BlendColor, this.backColor, this.RealBlend));
                    }
                    else
                    {
                        this.cachedBrush = this.CreateSolidBrush(this.backColor);
                    }
                }
            }
            return this.cachedBrush;
        }
        /// <summary>
        /// Per-channel linear mix truncated to int: amount 0 gives baseColor and 1 gives blendWith.
        /// Example: blendWith (255,255,255), baseColor (0,0,255), amount 0.25 gives R = 255*0.25 +
        /// 0*0.75 = 63.75, so 63, G 63 and B 255. If either color is Color.Empty the other is
        /// returned unchanged and alpha is not applied.
        /// </summary>
        private Color BlendColors(int alpha, Color blendWith, Color baseColor, float amount)
        {
            bool flag = blendWith == Color.Empty;
            Color result;
            if (flag)
            {
                result = baseColor;
            }
            else
            {
                bool flag2 = baseColor == Color.Empty;
                if (flag2)
                {
                    result = blendWith;
                }
                else
                {
                    int r = (int)((float)blendWith.R * amount + (float)baseColor.R * (1f - amount));
                    int g = (int)((float)blendWith.G * amount + (float)baseColor.G * (1f - amount));
                    int b = (int)((float)blendWith.B * amount + (float)baseColor.B * (1f - amount));
                    result = Color.FromArgb(alpha, r, g, b);
                }
            }
            return result;
        }
        /// <summary>
        /// Fixed full opacity used by GetDisplayColor.
        /// </summary>
        internal int RealAlpha
        {
            get
            {
                return 255;
            }
        }
        internal Janusa PredefinedStyle
        {
            get
            {
                return this.predefinedStyle;
            }
        }
        /// <summary>
        /// Janusa.a gives SystemColors.Control, Janusa.b gives SystemColors.Highlight, and any
        /// other value gives Color.Empty.
        /// </summary>
        private Color DefaultBackColor
        {
            get
            {
                Janusa janusa = this.predefinedStyle;
                Color result;
                if (janusa != Janusa.a)
                {
                    if (janusa != Janusa.b)
                    {
                        result = Color.Empty;
                    }
                    else
                    {
                        result = SystemColors.Highlight;
                    }
                }
                else
                {
                    result = SystemColors.Control;
                }
                return result;
            }
        }
        /// <summary>
        /// Accepts 0 through 1 or the -1 sentinel; any other value throws
        /// ArgumentOutOfRangeException.
        /// </summary>
        [Description("Indicates the percentage of the BlendColor to blend with the BackColor."), DefaultValue(-1f)]
        public float Blend
        {
            get
            {
                return this.blend;
            }
            set
            {
                bool flag = (double)value < 0.0 || (double)value > 1.0;
                if (flag)
                {
                    bool flag2 = value != -1f;
                    if (flag2)
                    {
                        throw new ArgumentOutOfRangeException();
                    }
                }
                bool flag3 = value != this.blend;
                if (flag3)
                {
                    this.blend = value;
                    this.InvalidateCalendar();
                }
            }
        }
        /// <summary>
        /// Same range rule as Blend, applied to the mix into BackColorGradient.
        /// </summary>
        [Description("Indicates the percentage of the BlendColor to blend with the BackColorGradient."), DefaultValue(-1f)]
        public float BlendGradient
        {
            get
            {
                return this.blendGradient;
            }
            set
            {
                bool flag = (double)value < 0.0 || (double)value > 1.0;
                if (flag)
                {
                    bool flag2 = value != -1f;
                    if (flag2)
                    {
                        throw new ArgumentOutOfRangeException();
                    }
                }
                bool flag3 = value != this.blendGradient;
                if (flag3)
                {
                    this.blendGradient = value;
                    this.InvalidateCalendar();
                }
            }
        }
        /// <summary>
        /// The explicit blend if set, else the Calendar's DefaultBlend, else 0 when there is no
        /// Calendar.
        /// </summary>
        internal float RealBlend
        {
            get
            {
                bool flag = this.blend != -1f;
                float result;
                if (flag)
                {
                    result = this.blend;
                }
                else
                {
                    bool flag2 = this.Calendar != null;
                    if (flag2)
                    {
                        result = this.Calendar.DefaultBlend;
                    }
                    else
                    {
                        result = 0f;
                    }
                }
                return result;
            }
        }
        /// <summary>
        /// Resolved the same way as RealBlend, starting from blendGradient.
        /// </summary>
        internal float RealBlendGradient
        {
            get
            {
                bool flag = this.blendGradient != -1f;
                float result;
                if (flag)
                {
                    result = this.blendGradient;
                }
                else
                {
                    bool flag2 = this.Calendar != null;
                    if (flag2)
                    {
                        result = this.Calendar.DefaultBlend;
                    }
                    else
                    {
                        result = 0f;
                    }
                }
                return result;
            }
        }
        /// <summary>
        /// Color that the blends mix toward; SystemColors.Window when there is no Calendar.
        /// </summary>
        internal Color BlendColor
        {
            get
            {
                bool flag = this.Calendar != null;
                Color result;
                if (flag)
                {
                    result = this.Calendar.BlendColor;
                }
                else
                {
                    result = SystemColors.Window;
                }
                return result;
            }
        }
        /// <summary>
        /// Returns the empty backColor when it is empty and the resolved blend is 0; otherwise
        /// blends at full opacity. With an empty backColor and a non-zero blend the result is
        /// BlendColor itself, since BlendColors returns blendWith when baseColor is empty.
        /// </summary>
        internal Color GetDisplayColor()
        {
            Color result;
            if (this.backColor.IsEmpty && this.RealBlend == 0f)
            {
                result = this.backColor;
            }
            else
            {
                Color color = this.BlendColors(this.RealAlpha, this.BlendColor, this.backColor, this.RealBlend);
                result = color;
            }
            return result;
        }
    }
}
