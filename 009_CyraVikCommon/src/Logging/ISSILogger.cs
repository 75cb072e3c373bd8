/*
 * Disposable logging contract: initialize with a directory, start a named log, write messages,
 * close it and delete old logs.
 */
using System;
using System.IO;

namespace CyraVik.Common.Logging
{
	public interface ISSILogger : IDisposable
	{
		#region Properties

		DirectoryInfo LogDirectory { get; }

		#endregion Properties

		#region Methods

		void Close();

		void Initialize(DirectoryInfo directoryInfo);

		void Log(string message);

		void Start(string logName = "");

		void DeleteOldLogs();

		#endregion Methods
	}
}
