/*
 * Attribute that marks how a property's value is treated by designer serialization. It offers
 * shared static instances for each visibility and compares by value.
 */
using System;
using System.ComponentModel;

namespace System.ComponentModel
{
	[AttributeUsage(AttributeTargets.Property)]
	public class DesignerSerializationVisibilityAttribute: Attribute
	{
        public static readonly DesignerSerializationVisibilityAttribute Content;
        public static readonly DesignerSerializationVisibilityAttribute Default;
        public static readonly DesignerSerializationVisibilityAttribute Hidden;
        public static readonly DesignerSerializationVisibilityAttribute Visible;

		static DesignerSerializationVisibilityAttribute()
		{
            Content = new DesignerSerializationVisibilityAttribute (DesignerSerializationVisibility.Content);
            Hidden = new DesignerSerializationVisibilityAttribute (DesignerSerializationVisibility.Hidden);
            Visible = new DesignerSerializationVisibilityAttribute (DesignerSerializationVisibility.Visible);

            // Default reuses the Visible instance, so the two are equal by reference as well as by
            // value.
            Default = Visible;
 		}

        private DesignerSerializationVisibility m_visibility;

        public DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility visiblity)
		{
			m_visibility = visiblity;
		}

        public DesignerSerializationVisibility Visibility {
		    get { return m_visibility; }
		}

        /// <summary>
        /// Two instances are equal when they carry the same visibility. This matches GetHashCode,
        /// which hashes only that value.
        /// </summary>
        public override bool Equals(object o)
        {
            if (o == this)
                return true;
            if (o == null)
                return false;

            DesignerSerializationVisibilityAttribute attr = (o as DesignerSerializationVisibilityAttribute);
            return (attr != null && attr.Visibility == m_visibility);
        }

		public override int GetHashCode()
		{
			return m_visibility.GetHashCode ();
		}
	}
}
