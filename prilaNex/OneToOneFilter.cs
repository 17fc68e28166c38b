#region using statements

using telbeLor;
#endregion

namespace prilaNex
{
	//A one to one filter is a filter that has the same number of output values as
	//input values

	/// <summary>
	/// Base class defining One-to-One filter implementation.
	/// </summary>
	public class OneToOneFilter : Filter
	{
		/// <summary>
		/// Adds no state; only marks filters whose output has one value per input value.
		/// </summary>
		public OneToOneFilter()
			: base()
		{
		}
	}
}
