/*
 * Contract for objects that are told when a window operation begins and when it ends.
 */
namespace StockTicker.Components.WindowBehavior
{
	public interface IWindowBehaviorTarget
	{
		void BeginOperation();
		void EndOperation();
	}
}
