/*
 * Brush that adds a corner radius and a set of rounded corners to the base brush settings, and
 * includes them in scaling, reset, copy, equality and the empty check. All four corners are
 * rounded by default and the radius starts at zero.
 */
using System;
using Renvaren.Drawing;
using System.Drawing;
using System.ComponentModel;
using System.Xml.Serialization;

namespace Renvaren.UIElements
{
    /// <summary>
    /// Brush that draws its background with rounded corners.
    /// </summary>
    public class UIRoundedBrush : UIBrush
    {
        private const Renvaren.Drawing.RoundedCornerStyles DefaultCornerStyle = Renvaren.Drawing.RoundedCornerStyles.TopLeft | Renvaren.Drawing.RoundedCornerStyles.TopRight | Renvaren.Drawing.RoundedCornerStyles.BottomLeft | Renvaren.Drawing.RoundedCornerStyles.BottomRight;

        /// <summary>
        /// Stored as a short; the property setter truncates with a cast, so setting 70000 stores
        /// 4464.
        /// </summary>
        private short m_cornerRadius;
        private Renvaren.Drawing.RoundedCornerStyles m_cornerStyle = DefaultCornerStyle;

        public UIRoundedBrush()
        {
        }

        public UIRoundedBrush(Color bkgColor)
            : base(bkgColor)
        {
        }

        public UIRoundedBrush(GradientColor gradient)
            : base(gradient)
        {
        }

        public UIRoundedBrush(Image image)
            : base(image)
        {
        }

        public UIRoundedBrush(Color bkgColor, Color borderColor, int borderThickness)
            : base(bkgColor, borderColor, borderThickness)
        {
        }

        public UIRoundedBrush(Renvaren.Drawing.RoundedCornerStyles cornerStyle, int cornerRadius)
        {
            m_cornerRadius = (short)cornerRadius;
            m_cornerStyle = cornerStyle;
        }

        /// <summary>
        /// The radius is scaled by the horizontal factor only, and only once per assigned value
        /// unless forced. For example, radius 5 with dx 1.5 becomes 7 after truncation, and a
        /// second unforced call leaves it at 7. Setting RoundedCornerRadius clears the flag so a
        /// new value is scaled again.
        /// </summary>
        internal override void Scale(float dx, float dy, bool bForce)
        {
            if (bForce || (m_internalFlags & InternalBrushFlags.CornerRadiusScaled) == 0)
            {
                m_internalFlags |= InternalBrushFlags.CornerRadiusScaled;
                if (m_cornerRadius > 0)
                    m_cornerRadius = (short)(dx * m_cornerRadius);
            }
            base.Scale(dx, dy, bForce);
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }

        public override bool Equals(object obj)
        {
            UIRoundedBrush brush = obj as UIRoundedBrush;
            // Any object that is not a UIRoundedBrush, including a plain UIBrush, is never equal.
            // The corner fields are compared before the base properties.
            if (brush == null || m_cornerStyle != brush.m_cornerStyle || m_cornerRadius != brush.m_cornerRadius)
                return false;
            return base.Equals(obj);
        }

        protected override BrushProperty Reset()
        {
            // Returns the base change flags plus the corner bit for each corner field that had to
            // be put back to its default.
            BrushProperty changed = base.Reset();
            if (m_cornerRadius != 0)
            {
                m_cornerRadius = 0;
                changed |= BrushProperty.CornerRadius;
            }
            if (m_cornerStyle != DefaultCornerStyle)
            {
                m_cornerStyle = DefaultCornerStyle;
                changed |= BrushProperty.CornerStyle;
            }
            return changed;
        }

        /// <summary>
        /// Copies all properties from the source brush
        /// </summary>
        public void Copy(UIRoundedBrush src)
        {
            // The corner fields are assigned directly, so no change notification is raised for
            // them; base.Copy handles the inherited properties.
            m_cornerStyle = src.m_cornerStyle;
            m_cornerRadius = src.m_cornerRadius;
            base.Copy(src);
        }

        /// <summary>
        /// Gets or sets the radius of the rounded corners
        /// </summary>
        [DefaultValue(0)]
        public int RoundedCornerRadius
        {
            get { return m_cornerRadius; }
            set
            {
                if (m_cornerRadius != (short)value)
                {
                    m_internalFlags &= ~InternalBrushFlags.CornerRadiusScaled;
                    m_cornerRadius = (short)value;
                    OnPropertyChanged(BrushProperty.CornerRadius);
                }
            }
        }

        /// <summary>
        /// Gets or sets which corners are rounded
        /// </summary>
        public Renvaren.Drawing.RoundedCornerStyles RoundedCornerStyles
        {
            get { return m_cornerStyle; }
            set
            {
                if (m_cornerStyle != value)
                {
                    m_cornerStyle = value;
                    OnPropertyChanged(BrushProperty.CornerStyle);
                }
            }
        }

        #region "Serialization Helpers"

        /// <summary>
        /// True whenever the corner set differs from all four corners.
        /// </summary>
        protected virtual bool ShouldSerializeRoundedCornerStyles()
        {
            return m_cornerStyle != DefaultCornerStyle;
        }

        public virtual void ResetRoundedCornerStyles()
        {
            RoundedCornerStyles = DefaultCornerStyle;
        }

        #endregion

        public override bool IsEmpty
        {
            get
            {
                // Empty only with zero radius, the default corners and an empty base brush.
                return m_cornerRadius == 0 && !ShouldSerializeRoundedCornerStyles() && base.IsEmpty;
            }
        }
    }
}
