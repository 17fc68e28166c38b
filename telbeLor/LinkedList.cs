#region using statements

using System;
using System.Collections;
#endregion
namespace telbeLor
{
	/// <summary>
	/// Implements a singly Linked List with a tail as well as a head node
	/// </summary>
	public class LinkedList : IEnumerable
	{
		#region Properties
		
		/// <summary>
		/// The tail is kept so Push can append in constant time without walking the list.
		/// </summary>
		protected LinkedListNode omHeadNode;
		protected LinkedListNode omTailNode;
		protected int imCount;	// Number of nodes in list

		#endregion

		#region Constructors
		
		/// <summary>
		/// Initialize the Linked List
		/// </summary>
		public LinkedList()
		{ imCount = 0; }
		#endregion

		#region Public Methods

		/// <summary>
		/// Gets the number of entries currently in the linked list
		/// </summary>
		public virtual int Count
		{get {return imCount;}}
		
		/// <summary>
		/// Values are copied head to tail starting at iIndex; the space check above means the loop
		/// cannot go past the end of the array.
		/// </summary>
		public virtual void CopyTo(Array oArray, int iIndex)
		{
			LinkedListNode node = omHeadNode;
			int i = iIndex;

			if (iIndex < 0)
				throw new ArgumentOutOfRangeException("iIndex", iIndex, "Index cannot be less than zero");

			if (oArray.Rank > 1)
				throw new ArgumentException("Copying array cannot be multidimensional", "Array");

			// Checked before the index-range test, so an iIndex equal to the length with a
			// non-empty list throws this error first.
			if ((imCount) > (oArray.Length - iIndex))
				throw new ArgumentException("The number of elements is greater than the available space from index in the destination array", "Array");

			if (iIndex >= oArray.Length)
				throw new ArgumentException("Index is equal to or greater than the length of array", "Index");

			while (node != null)
			{
				oArray.SetValue(node.Value, i++);
				node = node.Next;
			}
		}

		/// <summary>
		/// Clears the linked list
		/// </summary>
		public virtual void Clear()
		{
			// Dropping the head and tail references releases the whole chain of nodes.
			this.omTailNode = null;
			this.omHeadNode = null;
			this.imCount = 0;
		}

		/// <summary>
		/// Adds an entry to the linked list
		/// </summary>
		public virtual void Push(object oVal)
		{
			// An empty list needs the head set as well; otherwise the new node is linked after the
			// tail.
			if (this.imCount == 0)
			{
				this.omHeadNode = new LinkedListNode(oVal ,null);
				this.omTailNode = this.omHeadNode;
			}
			else
			{
				this.omTailNode.Next = new LinkedListNode(oVal, null);
				this.omTailNode = this.omTailNode.Next;
			}
			this.imCount ++;
		}
		#region IEnumerable Members

		public IEnumerator GetEnumerator()
		{
			return new LinkedListEnumerator(this, this.omHeadNode);
		}
		#endregion
		#endregion
	}
}
