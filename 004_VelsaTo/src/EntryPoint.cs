/*
 * Entry point: enables Windows Forms visual styles, then hands the command-line arguments to
 * SingleInstanceManager.Run on an STA thread.
 */
using System;
using System.Windows;
using VelsaTo.infrastructure;

namespace VelsaTo
{
	public class EntryPoint
	{
	    [STAThread]
        public static void Main(string[] args)
        {
            System.Windows.Forms.Application.EnableVisualStyles();

            VelsaTo.infrastructure.SingleInstanceManager sim = new  SingleInstanceManager();
            sim.Run(args);
        }
    }
}
