/*
 * Reads command-line switches; /T, in either case, sets ReleaseTest.
 */
using System;

using GallaTor.Logging;
using GallaTor.Common;
using GallaTor.Extensions;

namespace Lordaren.Progs.GestIpg.ClientWinforms
{
	internal sealed class LigneCommande : BaseLigneCommande
	{
		public LigneCommande(params string[] args) : base(args)
		{
			this.ReleaseTest = false;

			this.ProcessArguments(Array.Empty<string>());
		}

		protected override void DecodeArgument(int index, string argument)
		{
			// Padding keeps Substring from throwing on short input. "/t" becomes "/T" and matches,
			// but "/test" becomes "/TE" and is ignored.
			var arg = (argument + @"     ").Substring(0, 3).Trim().ToUpperInvariant();
			switch (arg)
			{
				case @"/T":
					this.ReleaseTest = true;
					break;
			}
		}

		public bool ReleaseTest { get; private set; }
	}
}
