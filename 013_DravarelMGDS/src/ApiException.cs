using System;

namespace Dravarel.MGDS
{
	/// <summary>
	/// Base Class for MGDS API errors
	/// </summary>
	public abstract class ApiException : ApplicationException
	{
		/// <summary>
		/// Flat list of (type, error) pairs: even index holds the type, the next index holds the
		/// error.
		/// </summary>
		private int[] _errorNums;
		private string _function;

		internal ApiException(string msg, string fn, int[] elist) : base(msg)
		{
			_function = fn;
			_errorNums = elist;
		}

		internal ApiException(string msg, string fn) : base(msg)
		{
			_function = fn;
			// Null when no codes were supplied, which makes ErrorOccurred return false.
			_errorNums = null;
		}

		/// <summary>
		/// Retrieve the name of the API function that caused an Exception.
		/// </summary>
		public string ApiFunction
		{
			get { return _function; }
		}

		/// <summary>
		/// Test to see if a given error combination has been triggered by the Exception.
		/// </summary>
		public bool ErrorOccurred(AppErrorType type, AppError err)
		{
			if(_errorNums == null)
				return false;

			// Steps two at a time; a trailing unpaired element is ignored. Example: {1,5,2,7}
			// matches only (1,5) and (2,7).
			for(int i=0;i+1 < _errorNums.Length;i += 2)
			{
				if(_errorNums[i] == (int)type && _errorNums[i+1] == (int)err)
					return true;
			}

			return false;
		}
	}
}
