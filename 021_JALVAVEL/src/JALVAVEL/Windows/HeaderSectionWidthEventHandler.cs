/*
 * Declares the handler signature taking a sender and HeaderSectionWidthEventArgs.
 */
using System;
using JALVAVEL.Windows;

namespace JALVAVEL.Windows
{
	public delegate void HeaderSectionWidthEventHandler(Object sender,HeaderSectionWidthEventArgs ea);
}
