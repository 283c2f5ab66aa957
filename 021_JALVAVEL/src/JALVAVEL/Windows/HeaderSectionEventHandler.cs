/*
 * Declares the handler signature taking a sender and HeaderSectionEventArgs.
 */
using System;
using JALVAVEL.Windows;

namespace JALVAVEL.Windows
{
	public delegate void HeaderSectionEventHandler(Object sender,HeaderSectionEventArgs ea);
}
