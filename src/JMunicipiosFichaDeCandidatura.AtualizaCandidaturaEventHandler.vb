' Adds a nested delegate type to the partial form class, for callbacks that receive one
' CandidaturaCab.
Imports System.ComponentModel
Imports System.Drawing
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms
Imports Gizmox.WebGUI.Common.Resources
Imports InovarSisoDal.CentralCandidaturas


Partial Class JMunicipiosFichaDeCandidatura
    Inherits InovarMais.Core.Web.FormBase

#Region "Web Designer"
#Region "Methods"

    ''' <summary>
    ''' Matching handlers take a single CandidaturaCab and return nothing; outside code must qualify
    ''' it with JMunicipiosFichaDeCandidatura.
    ''' </summary>
    Public Delegate Sub AtualizaCandidaturaEventHandler(candidatura As CandidaturaCab)

#End Region
#End Region
End Class
