/*
 * Declares an animation-effect contract, with an init call taking graphics, bounds and two bitmaps
 * and a percentage-driven scene call, plus a float-to-float function contract.
 */
namespace Renvaren.UIElements.Effects
{
	using System.Drawing;
	using Renvaren.Drawing;

	public interface IAnimationEffect
	{
		bool OnInit(System.Drawing.Graphics g, System.Drawing.Rectangle rect, VirtualBitmap src, VirtualBitmap dst);
		bool PrepareScene(int perc);
	}
	public interface IEffectMath
	{
		float Function(float x);
	}
}
