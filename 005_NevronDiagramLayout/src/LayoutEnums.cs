namespace Nevron.Diagram.Layout
{
	/// <summary>
	/// Specifies what the tree layout arranges.
	/// </summary>
	public enum TreeLayoutTarget
	{
		/// <summary>One tree for each connected graph that the nodes belong to.</summary>
		EntireTree,
		/// <summary>One tree for each node, made of the node and what its connectors lead to.</summary>
		SubTree
	}

	/// <summary>
	/// Specifies the direction in which the levels of a tree follow each other.
	/// </summary>
	public enum TreeLayoutExpand
	{
		TopToBottom,
		BottomToTop,
		LeftToRight,
		RightToLeft
	}

	/// <summary>
	/// Specifies how the tree layout resizes the nodes in the expand direction.
	/// </summary>
	public enum TreeLayoutExpandResize
	{
		DoNotResize,
		/// <summary>Every node takes the size of the largest node of its level.</summary>
		EqualToLevelSize
	}

	/// <summary>
	/// Specifies how the tree layout resizes the nodes in the span direction.
	/// </summary>
	public enum TreeLayoutSpanResize
	{
		DoNotResize,
		/// <summary>A parent takes the span of its children.</summary>
		EqualToChildrenSize
	}

	/// <summary>
	/// Specifies an alignment origin: the near side, the centre or the far side.
	/// </summary>
	public enum TreeLayoutAlign
	{
		Near,
		Center,
		Far
	}

	/// <summary>
	/// Specifies a predefined set of tree layout settings.
	/// </summary>
	public enum TreeLayoutScheme
	{
		Normal,
		NormalCompressed,
		Containment,
		Explorer
	}

	/// <summary>
	/// Specifies how the expansion of an item layout is limited.
	/// </summary>
	public enum ItemLayoutConstrainMode
	{
		/// <summary>By the maximum width (or height).</summary>
		Expand,
		/// <summary>By the maximum column (or row) count.</summary>
		Dimension
	}

	/// <summary>
	/// Specifies the direction in which an item layout fills its lines.
	/// </summary>
	public enum ItemLayoutExpandMode
	{
		Horizontal,
		Vertical
	}

	/// <summary>
	/// Specifies how the size of the item cells is determined.
	/// </summary>
	public enum ItemLayoutSizeMode
	{
		/// <summary>Columns as wide as their widest item, rows as high as their highest item.</summary>
		MinimalTable,
		/// <summary>Every cell as large as the largest item.</summary>
		EqualToMaxItem,
		/// <summary>Every cell as large as its own item.</summary>
		Minimal
	}
}
