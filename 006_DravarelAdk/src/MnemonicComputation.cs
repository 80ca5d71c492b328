namespace Dravarel.Adk
{
	public abstract partial class MnemonicDefinition
	{
		/// <summary>Marks the computations that give a text mnemonic its value.</summary>
		public interface ITextComputation { }

		/// <summary>Marks the computations that give a double mnemonic its value.</summary>
		public interface IDoubleComputation { }

		/// <summary>Marks the computations that give an integer mnemonic its value.</summary>
		public interface IIntegerComputation { }

		/// <summary>Marks the computations that give a length mnemonic its value.</summary>
		public interface ILengthComputation { }
	}
}
