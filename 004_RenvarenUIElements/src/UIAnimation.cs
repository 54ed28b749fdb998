using System;
using System.Windows.Forms;
using Renvaren.UIElements;
using Renvaren.UIElements.Effects;
using Renvaren.UIElements.Internals;

namespace Renvaren.UIElements
{
    /// <summary>
    /// UIAnimation class
    /// </summary>
    public class UIAnimation
	{
		/// <summary>
		/// Linear easing is used when callers give no effect math.
		/// </summary>
		static private IEffectMath m_effectMath = new LinearFunc(1);
		/// <summary>
		/// Default duration in milliseconds. Setting it to zero makes every default animation
		/// change visibility at once.
		/// </summary>
		static int m_animDelay = 300;

        /// <summary>
        /// Default Effect Math for all Animations
        /// </summary>
		public static IEffectMath DefaultEffectMath
		{
			set { m_effectMath = value; }
			get { return m_effectMath; }
		}

        /// <summary>
        /// Default duration for all Animations
        /// </summary>
		public static int DefaultAnimationDelay
		{
			set 
			{ 
				if (value < 0) 
					value = 0;
				m_animDelay = value; 
			}
			get { return m_animDelay; }
		}

		//========== static functions =====================================
		static private IAnimationEffect CreateAnimation(AnimationEffect type)
		{
			switch(type)
			{
				case AnimationEffect.MoveLeft:
				case AnimationEffect.PushLeft:
					return new PushLeftAnimationEffect();
                case AnimationEffect.MoveRight:
                case AnimationEffect.PushRight:
					return new PushRightAnimationEffect();
                case AnimationEffect.MoveUp:
                case AnimationEffect.PushUp:
					return new PushUpAnimationEffect();
                case AnimationEffect.MoveDown:
                case AnimationEffect.PushDown:
					return new PushDownAnimationEffect();
				case AnimationEffect.CoverLeft:
					return new CoverLeftAnimationEffect();
				case AnimationEffect.CoverRight:
					return new CoverRightAnimationEffect();
				case AnimationEffect.CoverUp:
					return new CoverUpAnimationEffect();
				case AnimationEffect.CoverDown:
					return new CoverDownAnimationEffect();
				case AnimationEffect.UncoverLeft:
					return new UncoverLeftAnimationEffect();
				case AnimationEffect.UncoverRight:
					return new UncoverRightAnimationEffect();
				case AnimationEffect.UncoverUp:
					return new UncoverUpAnimationEffect();
				case AnimationEffect.UncoverDown:
					return new UncoverDownAnimationEffect();
				case AnimationEffect.AlphaBlend:
					return new AlphaBlendAnimationEffect();
			}
			return null;
		}


		/// <summary>
		/// When showing or hiding a single element, Move becomes Cover to show and Uncover to hide.
		/// Other effects are the same as for an exchange.
		/// </summary>
		static private IAnimationEffect CreateShowHideAnimation(AnimationEffect type, bool bShow)
		{
			switch(type)
			{
				case AnimationEffect.MoveLeft:
					if (bShow)
						return new CoverLeftAnimationEffect();
					else
						return new UncoverLeftAnimationEffect();
				case AnimationEffect.MoveRight:
					if (bShow)
						return new CoverRightAnimationEffect();
					else
						return new UncoverRightAnimationEffect();
				case AnimationEffect.MoveUp:
					if (bShow)
						return new CoverUpAnimationEffect();
					else
						return new UncoverUpAnimationEffect();
				case AnimationEffect.MoveDown:
					if (bShow)
						return new CoverDownAnimationEffect();
					else
						return new UncoverDownAnimationEffect();
				default:
					return CreateAnimation(type);
			}
		}

		/// <summary>
		/// Show or Hide UIElement with a predefined animation effect
		/// </summary>
		/// <param name="bShow">true if we want to show element, false if we want hide it</param>
		/// <param name="e">UIElement to animate</param>
		/// <param name="effect">Animation effect type</param>
		/// <param name="effectMath">Effect math. Default LinearFunc(1.0)</param>
		/// <param name="duration">Duration of the effect in ms</param>
		static private void Show(bool bShow, UIElement e, AnimationEffect effect, IEffectMath effectMath, int duration)
		{
			// Nothing to do if the element is already in the requested state.
			if (bShow == e.Visible) return;

			UIElement p = e.Parent;

			// Animates only with a positive duration, a real effect, and a visible parent that is
			// attached to a container. Otherwise visibility is simply switched.
			if (duration > 0 && effect != AnimationEffect.None && p != null && p.Visible && p.ElementContainer != null)
			{
				// The container is painted first so the source scene matches what is on screen.
				p.ElementContainer.Update();
				using (ElementAnimationHelper sceneObj = new ElementAnimationHelper(p, e.Bounds))
				{
					// Capture the screen before and after the visibility change; the effect then
					// runs between these two frames.
					sceneObj.SaveBufferAsSourceScene();
					e.Visible = bShow;
					sceneObj.SaveBufferAsDestinationScene();

					IAnimationEffect effectF = CreateShowHideAnimation(effect, bShow);
					sceneObj.DoAnimation(effectF, duration,effectMath);
					effectF = null;
				}
			}
			else
			{
				e.Visible = bShow;
			}

		}

		/// <summary>
		/// Show UIElement with an animation effect
		/// </summary>
		/// <param name="e">UIElement to animate</param>
		/// <param name="effect">Animation effect type</param>
		/// <param name="effectMath">Effect math. Default LinearFunc(1.0)</param>
		/// <param name="duration">Duration of the effect in ms</param>
        public static void Show(UIElement e, AnimationEffect effect, IEffectMath effectMath, int duration)
		{
			Show(true, e, effect, effectMath, duration);
		}

		/// <summary>
		/// Show UIElement with an animation effect
		/// </summary>
		/// <param name="e">UIElement to animate</param>
		/// <param name="effect">Animation effect type</param>
        public static void Show(UIElement e, AnimationEffect effect)
		{
			Show(true, e, effect, m_effectMath, m_animDelay);
		}

		/// <summary>
		/// Show UIElement with default animation type (AlphaBlend 300 ms)
		/// </summary>
		/// <param name="e">UIElement to animate</param>
        public static void Show(UIElement e)
		{
			Show(true, e, AnimationEffect.AlphaBlend, m_effectMath, m_animDelay);
		}

		/// <summary>
		/// Hide UIElement with an animation effect
		/// </summary>
		/// <param name="e">UIElement to animate</param>
		/// <param name="effect">Animation effect type</param>
		/// <param name="effectMath">Effect math. Default LinearFunc(1.0)</param>
		/// <param name="duration">Duration of the effect in ms</param>
        public static void Hide(UIElement e, AnimationEffect effect, IEffectMath effectMath, int duration)
		{
			Show(false, e, effect, effectMath, duration);
		}

		/// <summary>
		/// Hide UIElement with an animation effect
		/// </summary>
		/// <param name="e">UIElement to animate</param>
		/// <param name="effect">Animation effect type</param>
        public static void Hide(UIElement e, AnimationEffect effect)
		{
			Show(false, e, effect, m_effectMath, m_animDelay);
		}

		/// <summary>
		/// Hide UIElement with default animation type (AlphaBlend 300 ms)
		/// </summary>
		/// <param name="e">UIElement to animate</param>
        public static void Hide(UIElement e)
		{
			Show(false, e, AnimationEffect.AlphaBlend, m_effectMath, m_animDelay);
		}

		/// <summary>
		/// Function that hides UIElement e1 and show UIElement e2 with predefined animation type
		/// </summary>
		/// <param name="e1">UIElement to hide</param>
		/// <param name="e2">UIElement to show</param>
		/// <param name="effect">Animation effect type</param>
		/// <param name="effectMath">Effect math. Default LinearFunc(1.0)</param>
		/// <param name="duration">Duration of the effect in ms</param>
        public static void Exchange(UIElement e1, UIElement e2, AnimationEffect effect, IEffectMath effectMath, int duration)
        {
            UIElement p = e1.Parent;

            // Returns when e1 is already hidden and e2 already shown, so the swap is already done.
            if (!e1.Visible && e2.Visible)
                return;

            // e2 takes over e1's grid cell and layout so it appears exactly where e1 was.
            e2.GridLocation = e1.GridLocation;
            e2.Layout = e1.Layout;

            // Animation also needs e2 to share e1's parent, since only the parent's area is
            // captured.
            if (duration > 0 && effect != AnimationEffect.None && p != null && p.ElementContainer != null && p.Visible && e2.Parent == p)
            {
                if (p.ElementContainer != null)
                    p.ElementContainer.Update();

                using (ElementAnimationHelper sceneObj = new ElementAnimationHelper(p, e1.Bounds))
                {
                    if (sceneObj.SaveBufferAsSourceScene())
                    {
                        e1.Visible = false;
                        e2.Visible = true;


                        if (sceneObj.SaveBufferAsDestinationScene())
                        {
                            IAnimationEffect effectF = CreateAnimation(effect);
                            sceneObj.DoAnimation(effectF, duration, effectMath);
                            effectF = null;
                        }

                        // The visibility was already swapped inside the animated path, so the
                        // plain swap below is skipped. If capturing the source scene fails,
                        // control falls through to it.
                        return;
                    }

                }
            }

            //this must be here! Do not change:
            e1.Visible = false;
            e2.Visible = true;
        }

		/// <summary>
		/// Function that hides UIElement e1 and show UIElement e2 with predefined animation type
		/// </summary>
		/// <param name="e1">UIElement to hide</param>
		/// <param name="e2">UIElement to show</param>
		/// <param name="effect">Animation effect type</param>
        public static void Exchange(UIElement e1, UIElement e2, AnimationEffect effect)
		{
			Exchange(e1, e2, effect, m_effectMath, m_animDelay);
		}
	}

}
