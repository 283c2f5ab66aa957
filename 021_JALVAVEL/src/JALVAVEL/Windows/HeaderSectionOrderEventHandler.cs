/*
 * Declares the handler signature taking a sender and HeaderSectionOrderEventArgs.
 */
using System;
using JALVAVEL.Windows;

namespace JALVAVEL.Windows
{
	public delegate void HeaderSectionOrderEventHandler(Object sender,HeaderSectionOrderEventArgs ea);
}
