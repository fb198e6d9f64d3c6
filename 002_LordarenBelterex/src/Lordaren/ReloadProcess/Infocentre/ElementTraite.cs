/*
 * Records the result of processing one Element by copying its title and id and starting in the
 * failed state with zero duration and zero records. Only ProcessTraitementOk switches it to OK and
 * stores the real duration and count. ToString and ToHtmlRow show the same five facts (id, title,
 * status, duration, records) as a text line or as a bordered table row for BilanTraitement's
 * reports.
 */
#nullable disable

using System;
using GallaTor.Extensions;
using Lordaren.InfraElevage.MajIC.Entities;
using Lordaren.InfraElevage.MajIC.StrongIds;

namespace Lordaren.ReloadProcess.Infocentre;

public sealed class ElementTraite
{
    private bool _finOk;
    private TimeSpan _duree;
    private int _nbEnr;

    public ElementTraite(Element elt)
    {
        ArgumentNullException.ThrowIfNull(elt);

        TitreElement = elt.TitreElement;
        Id = elt.Id;
        // Starting as a failure means an element whose processing never reports success is shown
        // as ERREUR.
        _finOk = false;
        _duree = TimeSpan.Zero;
        _nbEnr = 0;
    }

    public string NomElement => $"{TitreElement} (ID:{Id.EId})";

    public string TitreElement { get; private set; }

    public ElementId Id { get; private set; }

    public bool FinOk => _finOk;

    public int NombreEnregistrements => _nbEnr;

    public TimeSpan Duree => _duree;

    /// <summary>
    /// Nothing sets _finOk back to false, and a second call only overwrites the duration and the
    /// record count.
    /// </summary>
    public void ProcessTraitementOk(TimeSpan duree, int nbEnr)
    {
        _finOk = true;
        _duree = duree;
        _nbEnr = nbEnr;
    }

    public string ToHtmlRow()
    {
        // _finOk is set only together with the duration and count, so this error branch always
        // shows a zero duration and zero records.
        if (!_finOk)
        {
            return
                "<tr><td style=\"border-style:solid; border-width:thin\"> {0} </td><td style=\"border-style:solid; border-width:thin\"> {1} </td><td style=\"border-style:solid; border-width:thin\"> {2} </td><td style=\"border-style:solid; border-width:thin\"> {3} </td><td style=\"border-style:solid; border-width:thin\"> {4} </td></tr>"
                    .ToFormat(Id.EId, TitreElement, "ERREUR", Duree.ToDurationString(), NombreEnregistrements);
        }

        return
            "<tr><td style=\"border-style:solid; border-width:thin\"> {0} </td><td style=\"border-style:solid; border-width:thin\"> {1} </td><td style=\"border-style:solid; border-width:thin\"> {2} </td><td style=\"border-style:solid; border-width:thin\"> {3} </td><td style=\"border-style:solid; border-width:thin\"> {4} </td></tr>"
                .ToFormat(Id.EId, TitreElement, "OK", Duree.ToDurationString(), NombreEnregistrements);
    }

    /// <summary>
    /// Unlike ToHtmlRow, this puts NomElement (title plus "(ID:…)") in the first slot instead of
    /// the id and title in separate cells.
    /// </summary>
    public override string ToString()
    {
        if (!_finOk)
        {
            return
                "{0} - ERREUR [Tps: {1} / Enr: {2}]"
                    .ToFormat($"{NomElement}", $"{Duree.ToDurationString()}", $"{NombreEnregistrements}");
        }

        return
            "{0} - OK [Tps: {1} / Enr: {2}]"
                .ToFormat(NomElement, $"{Duree.ToDurationString()}", $"{NombreEnregistrements}");
    }
}
