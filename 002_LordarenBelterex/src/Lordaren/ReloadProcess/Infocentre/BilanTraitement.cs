/*
 * Collects the outcome of one reload run: a title built from either a list of element ids or a
 * programme, a start time taken at construction, and a collection of ElementTraite entries that
 * callers fill. The run stays "in progress" until FinTraitement stores an end time, and
 * MessageFinTraitement only builds its summary after that. The counts, the text list and the HTML
 * table are recomputed from Elements on every read, so they include entries added after
 * construction.
 */
#nullable disable

using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Text;
using GallaTor.Extensions;
using Lordaren.InfraElevage.MajIC.Entities;
using Lordaren.InfraElevage.MajIC.StrongIds;

namespace Lordaren.ReloadProcess.Infocentre;

public sealed class BilanTraitement
{
    private DateTime _dateFin;

    public BilanTraitement(IEnumerable<ElementId> elements)
    {
        ArgumentNullException.ThrowIfNull(elements);

        // Each ElementId is rendered through its own ToString, and an empty sequence yields a
        // title ending in "()".
        string strElements = string.Join(", ", elements);
        Titre = $"Liste d'éléments ({strElements})";
        Elements = new Collection<ElementTraite>();
        DateDebut = DateTime.Now;
    }

    public BilanTraitement(Programme prog)
    {
        ArgumentNullException.ThrowIfNull(prog);

        Titre = $"{prog.Id.PId} - {prog.Description}";
        Elements = new Collection<ElementTraite>();
        DateDebut = DateTime.Now;
    }

    public DateTime DateDebut { get; private set; }

    public DateTime DateFin => _dateFin;

    /// <summary>
    /// Before FinTraitement is called, _dateFin is default, so this subtraction gives a large
    /// negative span.
    /// </summary>
    public TimeSpan Duree => _dateFin - DateDebut;

    public Collection<ElementTraite> Elements { get; private set; }

    public string MessageFinTraitement
    {
        get
        {
            // The default DateTime is the "still running" marker, so passing default to
            // FinTraitement leaves the run in that state.
            if (_dateFin == default)
            {
                return
                    "ERREUR : Le message de fin de traitement ne peut être généré car le traitement est encore en cours !";
            }
            else
            {
                var msg =
                    "La mise à jour des éléments sélectionnées s'est terminée.\nBilan :\n" +
                    $"Traitement démarré le {DateDebut} et terminé le {DateFin}\n" +
                    $"=> Durée {Duree.ToDurationString()}\n" +
                    $"Nombre total d'élément(s) traité(s) : {NombreTotal}\n" +
                    $"Nombre d'élément(s) correctement mise à jour : {NombreOk}\n" +
                    $"Nombre d'élément(s) non mis à jour suite à une erreur : {NombreErreur}";
                return msg;
            }
        }
    }

    public string MessageListeElementsTraites
    {
        get
        {
            var strBuilder = new StringBuilder();

            foreach (var elt in Elements)
            {
                strBuilder.Append($"{elt}{Environment.NewLine}");
            }

            return strBuilder.ToString();
        }
    }

    public string MessageTableauHtmlElementsTraites
    {
        get
        {
            var strBuilder = new StringBuilder();
            // Each row supplies its own cell borders through ElementTraite.ToHtmlRow, and this
            // wrapper only opens and closes the table.
            strBuilder.Append(@"<table style=""border-style:solid; border-width:thin"">");

            foreach (var elt in Elements)
            {
                strBuilder.Append(elt.ToHtmlRow());
            }

            strBuilder.Append("</table>");

            return strBuilder.ToString();
        }
    }

    /// <summary>
    /// Any entry whose FinOk is false counts here, including one that never received a result, so
    /// NombreErreur plus NombreOk always equals NombreTotal.
    /// </summary>
    public int NombreErreur
    {
        get
        {
            var r = Elements.Where(elt => !elt.FinOk);
            return r.Count();
        }
    }

    public int NombreOk
    {
        get
        {
            var r = Elements.Where(elt => elt.FinOk);
            return r.Count();
        }
    }

    public int NombreTotal => Elements.Count;

    public string Titre { get; private set; }

    /// <summary>
    /// The end time is stored as given, with no check that it falls after DateDebut.
    /// </summary>
    public void FinTraitement(DateTime dtFin)
    {
        _dateFin = dtFin;
    }
}
