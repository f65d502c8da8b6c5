namespace CSharpLogo
{
	partial class Form1
	{
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components;

		/// <summary>
		/// The logo blended into every frame.
		/// </summary>
		private Syralia.MSimplTGA simplTGA;
	}
}
