namespace telbeLor
{
	/// <summary>
	/// Linked List node - Used as a replacement or addition to Arrays for data
	/// series and such.
	/// </summary>
	public class LinkedListNode
	{
		#region Properties
		
		public object Value;
		public LinkedListNode Next;

		#endregion

		#region Constructors

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="currValue"></param>
		/// <param name="nxNode"></param>
		public LinkedListNode(object currValue, LinkedListNode nxNode)
		{
			Value = currValue;
			Next = nxNode;
		}
		#endregion
	}
}
